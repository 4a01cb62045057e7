using Xunit;

// the program's forms share static state (CSharedObjects, the settings, the open archive)
[assembly: CollectionBehavior(DisableTestParallelization = true)]

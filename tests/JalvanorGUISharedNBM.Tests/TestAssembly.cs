using Xunit;

// the views share static state (CSharedObjects, the dictionary, the settings) and Mono's WinForms is not thread safe
[assembly: CollectionBehavior(DisableTestParallelization = true)]

using Xunit;

// one test at a time: Mono's runtime was seen to crash when test classes load in parallel
[assembly: CollectionBehavior(DisableTestParallelization = true)]

// Mono's Windows Forms and the shell's static DataServer do not take tests on several threads.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

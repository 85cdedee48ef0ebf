' Mono's Windows Forms and the shared DataServer settings do not take tests on several threads.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The VB tests share the test project's app settings and the data files beside it, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

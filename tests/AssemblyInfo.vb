' The tests share one running program, whose state is process-wide: they run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

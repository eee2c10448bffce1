' The tests share one UI thread, the program's settings and its folder, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

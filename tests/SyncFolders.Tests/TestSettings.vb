' The program keeps its state in shared modules (options, the sync run), so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

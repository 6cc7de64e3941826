' The program keeps its state in modules and forms: tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

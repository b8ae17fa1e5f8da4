' The program keeps its state in shared module fields, the registry and DVP.xml: one test at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

Imports Xunit

' Windows Forms under Mono draws text through one native library that is not safe to use from two
' threads at once: forms tested in parallel crash the run. The tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

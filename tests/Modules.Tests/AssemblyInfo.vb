Imports Xunit

' Windows Forms under Mono is driven from one thread at a time, so the window tests run one after
' another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

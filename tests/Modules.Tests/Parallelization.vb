' Windows Forms under Mono serves one UI thread at a time: test classes that create controls run
' one after another, not side by side.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

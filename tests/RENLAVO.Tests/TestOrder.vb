' The program keeps its state in modules (moddata, ModCustomer...) and the current folder, as one
' user's session does: test classes run one after another, not side by side.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

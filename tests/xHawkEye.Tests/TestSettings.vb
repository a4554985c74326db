' The tests drive WinForms windows, sockets and one shared database: they run one class at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

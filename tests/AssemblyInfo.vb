' The tests share the settings folder, the stand-ins and WinForms, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

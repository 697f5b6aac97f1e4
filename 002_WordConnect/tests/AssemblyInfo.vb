' The tests share one display, the plug-in's INI file beside them and the registry: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The tests share the program's globals and one window at a time: run them one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

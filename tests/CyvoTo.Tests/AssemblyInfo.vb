' The update test points the process-wide default web proxy at a listener of its own.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

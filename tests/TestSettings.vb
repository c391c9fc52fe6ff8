' The test classes share the programs' registry settings, their Shared state and port 13000:
' they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

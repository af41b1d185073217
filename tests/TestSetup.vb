' Tests share the program's global settings (BaseM), so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

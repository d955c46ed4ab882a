' WinForms under Mono is not safe to drive from several test threads at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

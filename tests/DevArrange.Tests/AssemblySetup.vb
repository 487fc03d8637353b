' WinForms under Mono keeps one UI thread: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

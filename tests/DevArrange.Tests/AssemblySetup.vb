' WinForms under Mono keeps one UI thread, and the tests share the database and the open forms:
' they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The tests share the signed-in user's stored date range and store selection: one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

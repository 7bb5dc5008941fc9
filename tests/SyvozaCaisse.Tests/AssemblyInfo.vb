' The tests open the programs' modal screens and share the signed-in user's stored state: one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

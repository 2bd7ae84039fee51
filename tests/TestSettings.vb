' The libraries keep shared state (FunctionManager, MessageManager): the test classes run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

' Windows Forms wants one thread, and My.Forms instances are per thread: no parallel tests.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

' Tests share files in the base directory (LogWriter.Config.xml) and one display: run them one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

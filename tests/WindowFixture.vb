<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The main window's tests share the program's module state, so they run one at a time.</summary>
<CollectionDefinition("Main window")>
Public Class MainWindowCollection
End Class

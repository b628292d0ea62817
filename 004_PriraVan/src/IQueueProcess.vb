''' <summary>
''' Contract for a process that starts and stops asynchronously, reporting progress, errors and
''' completion through events and properties.
''' </summary>
Public Interface IQueueProcess

  Event ProcessProgress(pValue As Integer)
  Event ProcessError(pError As String)
  Event ProcessCompleted()

  ReadOnly Property Progress As Integer
  Property ProcessProgressControl As utrlProcessProgress
  ReadOnly Property ProcessName As String

  Sub Start()
  Function StartProcess() As Task(Of Boolean)
  Function StopProcess() As Task(Of Boolean)

End Interface

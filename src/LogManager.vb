Imports System.Reflection
Imports System.Diagnostics

''' <summary>
''' LogManager is the central point of execution for the logging system. It provides the ILog object, which will be used by classes for logging.
''' </summary>
''' <example>
''' Using the GetLogger() method will return a logger for the current class:
''' <code>
''' Namespace MyApp.MyFeature
'''    Private Shared ReadOnly Log As ILog = LogManager.GetLogger()
''' End Namespace
''' </code>
''' Alternatively, the logger can be specified. This approach gives you direct control over the logging granularity.
''' <code>
''' Namespace MyApp
'''    Private Shared ReadOnly Log As ILog = LogManager.GetLogger("MyApp.MyFeature")
''' End Namespace
''' </code>
''' </example>
Public NotInheritable Class LogManager
  Public Shared Function GetLogger() As ILog
    ' Frame 1 is the method that called GetLogger, so the logger takes the full name of that
    ' method's declaring type.
    Dim frame As New StackFrame(1)
    Dim thisType = frame.GetMethod().DeclaringType
    Return GetLogger(Assembly.GetCallingAssembly(), thisType.FullName)
  End Function

  ''' <summary>
  ''' Return a logger object
  ''' </summary>
  ''' <param name="name">The name of the new logger.</param>
  Public Shared Function GetLogger(ByVal name As String) As ILog
    ' GetCallingAssembly is called in each public overload because inside the private helper it
    ' would return this library's assembly.
    Return GetLogger(Assembly.GetCallingAssembly(), name)
  End Function

  Public Shared Function GetLogger(ByVal obj As Object) As ILog
    ' Uses the runtime type, so a derived instance logs under its own type name; passing Nothing
    ' throws.
    Return GetLogger(Assembly.GetCallingAssembly(), obj.GetType().FullName)
  End Function

  Public Shared Function GetLogger(ByVal type As Type) As ILog
    Return GetLogger(Assembly.GetCallingAssembly(), type.FullName)
  End Function

  Public Shared Function GetLogger(Of T)() As ILog
    Return GetLogger(Assembly.GetCallingAssembly(), GetType(T).FullName)
  End Function

  Private Shared Function GetLogger(ByVal assembly As Assembly, ByVal name As String) As Logger
    Return New Logger(log4net.LogManager.GetLogger(assembly, name))
  End Function
End Class

''' <summary>
''' A logger handed out by LogManager. Each level has a plain call, one with an exception, and
''' Format calls that render their arguments with the invariant culture.
''' </summary>
Public Interface ILog
  ''' <summary>
  ''' The tests expect every call, at any level, to write one event at its own level, located at the
  ''' caller's method rather than inside the logger.
  ''' </summary>
  Sub Trace(message As Object)
  Sub Trace(message As Object, exception As Exception)
  ''' <summary>
  ''' Under a de-DE current culture the tests expect 1234.5 to render as "1234.5", not "1234,5".
  ''' </summary>
  Sub TraceFormat(format As String, ParamArray args As Object())
  ''' <summary>
  ''' The exception comes first because a ParamArray parameter must be last, so it cannot follow the
  ''' arguments as it follows the message in the plain overload.
  ''' </summary>
  Sub TraceFormat(ex As Exception, format As String, ParamArray args As Object())

  Sub Debug(message As Object)
  Sub Debug(message As Object, exception As Exception)
  Sub DebugFormat(format As String, ParamArray args As Object())
  Sub DebugFormat(ex As Exception, format As String, ParamArray args As Object())

  Sub Info(message As Object)
  Sub Info(message As Object, exception As Exception)
  Sub InfoFormat(format As String, ParamArray args As Object())
  Sub InfoFormat(ex As Exception, format As String, ParamArray args As Object())

  Sub Warn(message As Object)
  Sub Warn(message As Object, exception As Exception)
  Sub WarnFormat(format As String, ParamArray args As Object())
  Sub WarnFormat(ex As Exception, format As String, ParamArray args As Object())

  ''' <summary>
  ''' Brackets are needed because Error is a Visual Basic keyword.
  ''' </summary>
  Sub [Error](message As Object)
  Sub [Error](message As Object, exception As Exception)
  Sub ErrorFormat(format As String, ParamArray args As Object())
  Sub ErrorFormat(ex As Exception, format As String, ParamArray args As Object())

  Sub Fatal(message As Object)
  Sub Fatal(message As Object, exception As Exception)
  Sub FatalFormat(format As String, ParamArray args As Object())
  Sub FatalFormat(ex As Exception, format As String, ParamArray args As Object())
End Interface

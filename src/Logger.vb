' Adapts a log4net logger to the program's ILog interface. LogManager creates one for each
' GetLogger call. Every level method, plain or formatted, ends in Append, which hands the level,
' message and optional exception to the wrapped log4net logger. Formatted variants pass a
' SystemStringFormat object instead of a finished string. The Is...Enabled properties query the
' same inner logger, which is the only state held.
Imports log4net.Core
Imports log4net.Util

Friend NotInheritable Class Logger
  Implements ILog

  ''' <summary>
  ''' The wrapped log4net logger, set once in the constructor and used by every property and method
  ''' here.
  ''' </summary>
  Private ReadOnly Log As log4net.ILog
  ''' <summary>
  ''' Passed to log4net as the stack boundary type, so caller location info (class, method, line)
  ''' comes from the code that called this wrapper rather than from Logger itself.
  ''' </summary>
  Private Shared ReadOnly DeclaringType As Type = GetType(Logger)

  ''' <summary>
  ''' Each Is...Enabled property checks the logger's effective level. A logger at Warn, as
  ''' LogConfigurator sets for NHibernate, reports False for Trace, Debug and Info and True for
  ''' Warn, Error and Fatal.
  ''' </summary>
  Friend ReadOnly Property IsTraceEnabled As Boolean
    Get
      Return Log.Logger.IsEnabledFor(Level.Trace)
    End Get
  End Property

  Friend ReadOnly Property IsDebugEnabled As Boolean
    Get
      Return Log.Logger.IsEnabledFor(Level.Debug)
    End Get
  End Property

  Friend ReadOnly Property IsInfoEnabled As Boolean
    Get
      Return Log.Logger.IsEnabledFor(Level.Info)
    End Get
  End Property

  Friend ReadOnly Property IsWarnEnabled As Boolean
    Get
      Return Log.Logger.IsEnabledFor(Level.Warn)
    End Get
  End Property

  Friend ReadOnly Property IsErrorEnabled As Boolean
    Get
      Return Log.Logger.IsEnabledFor(Level.Error)
    End Get
  End Property

  Friend ReadOnly Property IsFatalEnabled As Boolean
    Get
      Return Log.Logger.IsEnabledFor(Level.Fatal)
    End Get
  End Property

  Friend Sub New(innerLog As log4net.ILog)
    Log = innerLog
  End Sub

  ''' <summary>
  ''' Single-argument overloads pass Nothing as the exception, so each level funnels through its
  ''' two-argument form and then Append.
  ''' </summary>
  Friend Sub Trace(message As Object) Implements ILog.Trace
    Trace(message, Nothing)
  End Sub

  Friend Sub Trace(message As Object, exception As Exception) Implements ILog.Trace
    Append(Level.Trace, message, exception)
  End Sub

  ''' <summary>
  ''' The format and arguments are not rendered to text here; SystemStringFormat formats them only
  ''' when the message is rendered.
  ''' </summary>
  Friend Sub TraceFormat(format As String, ParamArray args As Object()) Implements ILog.TraceFormat
    Trace(StringFormat(format, args), Nothing)
  End Sub

  Friend Sub TraceFormat(ex As Exception, format As String, ParamArray args As Object()) Implements ILog.TraceFormat
    Trace(StringFormat(format, args), ex)
  End Sub

  Friend Sub Debug(message As Object) Implements ILog.Debug
    Debug(message, Nothing)
  End Sub

  Friend Sub Debug(message As Object, exception As Exception) Implements ILog.Debug
    Append(Level.Debug, message, exception)
  End Sub

  Friend Sub DebugFormat(format As String, ParamArray args As Object()) Implements ILog.DebugFormat
    Debug(StringFormat(format, args), Nothing)
  End Sub

  Friend Sub DebugFormat(ex As Exception, format As String, ParamArray args As Object()) Implements ILog.DebugFormat
    Debug(StringFormat(format, args), ex)
  End Sub

  Friend Sub Info(message As Object) Implements ILog.Info
    Info(message, Nothing)
  End Sub

  Friend Sub Info(message As Object, exception As Exception) Implements ILog.Info
    Append(Level.Info, message, exception)
  End Sub

  Friend Sub InfoFormat(format As String, ParamArray args As Object()) Implements ILog.InfoFormat
    Info(StringFormat(format, args), Nothing)
  End Sub

  Friend Sub InfoFormat(ex As Exception, format As String, ParamArray args As Object()) Implements ILog.InfoFormat
    Info(StringFormat(format, args), ex)
  End Sub

  Friend Sub Warn(message As Object) Implements ILog.Warn
    Warn(message, Nothing)
  End Sub

  Friend Sub Warn(message As Object, exception As Exception) Implements ILog.Warn
    Append(Level.Warn, message, exception)
  End Sub

  Friend Sub WarnFormat(format As String, ParamArray args As Object()) Implements ILog.WarnFormat
    Warn(StringFormat(format, args), Nothing)
  End Sub

  Friend Sub WarnFormat(ex As Exception, format As String, ParamArray args As Object()) Implements ILog.WarnFormat
    Warn(StringFormat(format, args), ex)
  End Sub

  Friend Sub [Error](message As Object) Implements ILog.[Error]
    [Error](message, Nothing)
  End Sub

  Friend Sub [Error](message As Object, exception As Exception) Implements ILog.[Error]
    Append(Level.Error, message, exception)
  End Sub

  Friend Sub ErrorFormat(format As String, ParamArray args As Object()) Implements ILog.ErrorFormat
    [Error](StringFormat(format, args), Nothing)
  End Sub

  Friend Sub ErrorFormat(ex As Exception, format As String, ParamArray args As Object()) Implements ILog.ErrorFormat
    [Error](StringFormat(format, args), ex)
  End Sub

  Friend Sub Fatal(message As Object) Implements ILog.Fatal
    Fatal(message, Nothing)
  End Sub

  Friend Sub Fatal(message As Object, exception As Exception) Implements ILog.Fatal
    Append(Level.Fatal, message, exception)
  End Sub

  Friend Sub FatalFormat(format As String, ParamArray args As Object()) Implements ILog.FatalFormat
    Fatal(StringFormat(format, args), Nothing)
  End Sub

  Friend Sub FatalFormat(ex As Exception, format As String, ParamArray args As Object()) Implements ILog.FatalFormat
    Fatal(StringFormat(format, args), ex)
  End Sub

  ''' <summary>
  ''' Single sink for all levels; log4net drops the call when the level is not enabled for this
  ''' logger.
  ''' </summary>
  Private Sub Append(level As Level, message As Object, exception As Exception)
    Log.Logger.Log(DeclaringType, level, message, exception)
  End Sub

  ''' <summary>
  ''' InvariantCulture keeps numbers and dates independent of the thread's culture, e.g. "{0}" with
  ''' 1.5 yields "1.5", never "1,5".
  ''' </summary>
  Private Function StringFormat(format As String, ParamArray args As Object()) As SystemStringFormat
    Return New SystemStringFormat(System.Globalization.CultureInfo.InvariantCulture, format, args)
  End Function
End Class

''' <summary>
''' The calling application's part: its App.config holds the log4net section, and it sets the
''' property, configures once, then logs through loggers got each way LogManager offers.
''' </summary>
Module Program
  ''' <summary>
  ''' Has no members; an instance is passed to the object overload of GetLogger, which, as the tests
  ''' check, names the logger after the object's runtime type.
  ''' </summary>
  Private Class Worker
  End Class

  Sub Main()
    LogConfigurator.SetProperty("AppName", "example")
    Console.WriteLine("Configure: " & LogConfigurator.Configure())
    ' Configure returns True only on the call that does the configuring, so this repeat prints
    ' False.
    Console.WriteLine("Configure again: " & LogConfigurator.Configure())
    Console.WriteLine("Log file: " & LogConfigurator.GetLogFilePath())

    ' With no argument the logger is named after the calling type, here Program.
    Dim byCaller = LogManager.GetLogger()
    Dim byName = LogManager.GetLogger("Example.ByName")
    Dim byObject = LogManager.GetLogger(New Worker())
    Dim byType = LogManager.GetLogger(GetType(Console))
    Dim byTypeArgument = LogManager.GetLogger(Of Uri)()
    Dim ex As New InvalidOperationException("Example failure")

    ' The Format calls render 1234.5 as "1234.5" whatever the current culture.
    byCaller.Trace("Trace message") : byCaller.Trace("Trace with an exception", ex) : byCaller.TraceFormat("Trace {0}", 1234.5)
    byName.Debug("Debug message") : byName.Debug("Debug with an exception", ex) : byName.DebugFormat("Debug {0}", 1234.5)
    byObject.Info("Info message") : byObject.Info("Info with an exception", ex) : byObject.InfoFormat("Info {0}", 1234.5)
    byType.Warn("Warn message") : byType.Warn("Warn with an exception", ex) : byType.WarnFormat("Warn {0}", 1234.5)
    byTypeArgument.Error("Error message") : byTypeArgument.Error("Error with an exception", ex) : byTypeArgument.ErrorFormat("Error {0}", 1234.5)
    byCaller.Fatal("Fatal message") : byCaller.Fatal("Fatal with an exception", ex) : byCaller.FatalFormat("Fatal {0}", 1234.5)
  End Sub
End Module

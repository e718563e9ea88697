''' <summary>
''' Configures logging once, as the calling application does at its start: the property first,
''' then Configure, which reads the test host's config file (App.config, copied as
''' testhost.dll.config).
''' </summary>
Public Class ConfiguredLog
  ''' <summary>
  ''' True only for the call that did the configuring; xUnit builds this fixture once for the class,
  ''' so the tests can check that this call was the first.
  ''' </summary>
  Public ReadOnly FirstConfigure As Boolean

  Public Sub New()
    ' The value matches the file name LogFile expects, logs/jade-test.log, which the file test
    ' reads back.
    LogConfigurator.SetProperty("LogName", "jade-test")
    FirstConfigure = LogConfigurator.Configure()
  End Sub
End Class

Public Class LoggingTests
  Implements IClassFixture(Of ConfiguredLog)

  Private ReadOnly Configured As ConfiguredLog
  ''' <summary>
  ''' Compared exactly with GetLogFilePath, so it must be the full path under the test output
  ''' folder.
  ''' </summary>
  Private Shared ReadOnly LogFile As String = Path.Combine(AppContext.BaseDirectory, "logs", "jade-test.log")

  Public Sub New(configured As ConfiguredLog)
    Me.Configured = configured
  End Sub

  ''' <summary>
  ''' Base and Derived let the object overload, which uses the runtime type, be told apart from
  ''' GetLogger(Of Base), which uses the type argument.
  ''' </summary>
  Private Class Base
  End Class

  Private Class Derived
    Inherits Base
  End Class

  ''' <summary>The events that the MemoryAppender on the root has kept.</summary>
  Private Shared Function Events() As LoggingEvent()
    ' Single throws unless exactly one MemoryAppender is configured; its events pile up across all
    ' tests, so callers filter by logger name or a unique message.
    Return log4net.LogManager.GetRepository().GetAppenders().OfType(Of MemoryAppender)().Single().GetEvents()
  End Function

  Private Shared Function EventsOf(loggerName As String) As LoggingEvent()
    Return Events().Where(Function(e) e.LoggerName = loggerName).ToArray()
  End Function

  Private Shared Function LoggedName(log As ILog) As String
    ' A fresh GUID makes the message unique, so Single finds this event and no other test's.
    Dim marker = Guid.NewGuid().ToString()
    log.Info(marker)
    Return Events().Single(Function(e) e.RenderedMessage = marker).LoggerName
  End Function

  Private Shared Function LevelOf(loggerName As String) As Level
    ' Exists gives the logger only if the repository already has it, and Level is the level set on
    ' that logger itself, not one inherited from a parent.
    Return CType(log4net.LogManager.Exists(loggerName).Logger, log4net.Repository.Hierarchy.Logger).Level
  End Function

  <Fact>
  Public Sub ConfigureReadsTheConfigFileOnceAndSetsDefaultLevels()
    Assert.True(Configured.FirstConfigure)
    Assert.False(LogConfigurator.Configure())
    Assert.Equal(Level.Warn, LevelOf("NHibernate"))
    Assert.Equal(Level.Error, LevelOf("NHibernate.Cache.ReadWriteCache"))
    Assert.Equal(Level.Off, LevelOf("NHibernate.AdoNet.AbstractBatcher"))
    Assert.Equal(Level.Warn, LevelOf("Quartz"))
    ' The config file names this one, so it keeps its own level instead of the default Off.
    Assert.Equal(Level.Error, LevelOf("NHibernate.Util.ADOExceptionReporter"))
  End Sub

  <Fact>
  Public Sub SetPropertyNamesTheFileThatTheEventsGoTo()
    Dim marker = Guid.NewGuid().ToString()
    LogManager.GetLogger("Tests.File").Info(marker)
    ' FileShare.ReadWrite lets the file be read while the appender still has it open for writing.
    Using reader As New StreamReader(New FileStream(LogFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
      Assert.Contains(marker, reader.ReadToEnd())
    End Using
  End Sub

  <Fact>
  Public Sub GetLogFilePathIsTheFullPathOfTheRootAppenderNamedRFA()
    Assert.Equal(LogFile, LogConfigurator.GetLogFilePath())
  End Sub

  <Fact>
  Public Sub GetLoggerNamesTheLoggerAfterTheCallerNameObjectOrType()
    Assert.Equal(GetType(LoggingTests).FullName, LoggedName(LogManager.GetLogger()))
    Assert.Equal("Tests.Named", LoggedName(LogManager.GetLogger("Tests.Named")))
    Dim obj As Base = New Derived()
    ' obj is typed Base, yet the name is Derived's.
    Assert.Equal(GetType(Derived).FullName, LoggedName(LogManager.GetLogger(obj)))
    Assert.Equal(GetType(Uri).FullName, LoggedName(LogManager.GetLogger(GetType(Uri))))
    Assert.Equal(GetType(Base).FullName, LoggedName(LogManager.GetLogger(Of Base)()))
  End Sub

  <Fact>
  Public Sub EachLevelWritesAnEventAtThatLevelLocatedAtTheCaller()
    Dim log = LogManager.GetLogger("Tests.Levels")
    log.Trace("m")
    log.Debug("m")
    log.Info("m")
    log.Warn("m")
    log.Error("m")
    log.Fatal("m")
    Dim events = EventsOf("Tests.Levels")
    Assert.Equal({Level.Trace, Level.Debug, Level.Info, Level.Warn, Level.Error, Level.Fatal}, events.Select(Function(e) e.Level))
    ' The events must be located at this test method, not at the wrapper's own methods.
    Assert.All(events, Sub(e) Assert.Equal(NameOf(EachLevelWritesAnEventAtThatLevelLocatedAtTheCaller), e.LocationInformation.MethodName))
  End Sub

  <Fact>
  Public Sub ExceptionOverloadsCarryTheException()
    Dim log = LogManager.GetLogger("Tests.Exceptions")
    Dim ex As New InvalidOperationException("boom")
    log.Trace("m", ex)
    log.TraceFormat(ex, "{0}", 1)
    log.Debug("m", ex)
    log.DebugFormat(ex, "{0}", 1)
    log.Info("m", ex)
    log.InfoFormat(ex, "{0}", 1)
    log.Warn("m", ex)
    log.WarnFormat(ex, "{0}", 1)
    log.Error("m", ex)
    log.ErrorFormat(ex, "{0}", 1)
    log.Fatal("m", ex)
    log.FatalFormat(ex, "{0}", 1)
    Dim events = EventsOf("Tests.Exceptions")
    ' Each level appears twice, from the plain and the Format overload, in call order.
    Assert.Equal({Level.Trace, Level.Trace, Level.Debug, Level.Debug, Level.Info, Level.Info,
                  Level.Warn, Level.Warn, Level.Error, Level.Error, Level.Fatal, Level.Fatal}, events.Select(Function(e) e.Level))
    ' Same checks that the very instance passed in is carried, not a copy.
    Assert.All(events, Sub(e) Assert.Same(ex, e.ExceptionObject))
  End Sub

  <Fact>
  Public Sub FormatCallsUseTheInvariantCulture()
    Dim log = LogManager.GetLogger("Tests.Format")
    Dim culture = Globalization.CultureInfo.CurrentCulture
    Globalization.CultureInfo.CurrentCulture = New Globalization.CultureInfo("de-DE")
    Try
      ' Confirms that de-DE really writes a comma here, so the invariant result below is a real
      ' difference.
      Assert.Equal("1234,5", String.Format("{0}", 1234.5))
      log.TraceFormat("{0}", 1234.5)
      log.DebugFormat("{0}", 1234.5)
      log.InfoFormat("{0}", 1234.5)
      log.WarnFormat("{0}", 1234.5)
      log.ErrorFormat("{0}", 1234.5)
      log.FatalFormat("{0}", 1234.5)
      Dim events = EventsOf("Tests.Format")
      Assert.Equal({Level.Trace, Level.Debug, Level.Info, Level.Warn, Level.Error, Level.Fatal}, events.Select(Function(e) e.Level))
      Assert.All(events, Sub(e) Assert.Equal("1234.5", e.RenderedMessage))
    Finally
      ' Restored so later code on this thread keeps its culture.
      Globalization.CultureInfo.CurrentCulture = culture
    End Try
  End Sub

  <Fact>
  Public Sub CallsBelowTheEffectiveLevelWriteNothing()
    ' NHibernate.Session inherits the Warn that Configure gives NHibernate.
    Dim log = LogManager.GetLogger("NHibernate.Session")
    ' Info is below the inherited Warn, so only "loud" is recorded.
    log.Info("quiet")
    log.Warn("loud")
    Assert.Equal({"loud"}, EventsOf("NHibernate.Session").Select(Function(e) e.RenderedMessage))
  End Sub
End Class

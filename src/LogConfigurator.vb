Imports System.IO
Imports log4net.Repository.Hierarchy
Imports log4net.Appender
Imports log4net.Core
Imports System.Linq
Imports log4net

''' <summary>
''' Configure the logging subsystem. Do this once, before any logging occurs.
''' </summary>
Public NotInheritable Class LogConfigurator
  Private Sub New()
  End Sub

  ''' <summary>
  ''' Configure for logging. You must do this once, before any logging can happen.
  ''' This can be done anywhere (web site, windows application...) 
  ''' Subsequent calls are unnecessary.
  ''' </summary>
  ''' <returns>A boolean flag indicating whether Log4Net was configured by this method, i.e.,
  ''' will return True the first time called, and False every subsequent time.</returns>
  ''' <remarks>Should be in the log4net.config file.</remarks>
  Public Shared Function Configure() As Boolean
    ' The repository counts as configured after any configuration has run, so later calls skip
    ' reloading and the levels set below stay as they are.
    If log4net.LogManager.GetRepository.Configured Then
      Return False
    End If
    log4net.Config.XmlConfigurator.Configure()

    'These loggers should not spam with Debug or Info logs, only important messages
    SetLevel("NHibernate", Level.Warn)

    SetLevel("NHibernate.Cache.ReadWriteCache", Level.Error)
    SetLevel("NHibernate.Engine.StatefulPersistenceContext.ProxyWarnLog", Level.Error)
    SetLevel("NHibernate.Util.ADOExceptionReporter", Level.Off)
    SetLevel("NHibernate.AdoNet.AbstractBatcher", Level.Off)

    SetLevel("Quartz", Level.Warn)

    Return True
  End Function

  Public Shared Function GetLogFilePath() As String
    Return GetLogFilePath("RFA")
  End Function

  ''' <summary>
  ''' Set a property for use in the LOG4Net configuration file
  ''' </summary>
  ''' <param name="name">Name of the property to set</param>
  ''' <param name="value">Value of the property</param>
  ''' <remarks>Call this prior to Connection being created to get it to use this value to override what is in the config file</remarks>
  Public Shared Sub SetProperty(name As String, value As String)
    ' Set before Configure when the configuration uses the value, for example in a file name,
    ' since those values are read when the appenders are activated.
    GlobalContext.Properties.Item(name) = value
  End Sub

  Friend Shared Function GetLogFilePath(name As String) As String
    ' Returns Nothing when no root appender of that name exists.
    Return GetAppender(Of FileAppender)(name)?.File
  End Function

  Friend Shared Sub SetLockingModel(name As String)
    Dim app As FileAppender = GetAppender(Of FileAppender)(name)
    If Not app Is Nothing Then
      ' MinimalLock opens the file only while writing each event, so other processes can write
      ' to it too; ActivateOptions makes the new model take effect.
      app.LockingModel = New FileAppender.MinimalLock
      app.ActivateOptions()
    End If
  End Sub

  Private Shared Function GetAppender(Of T As IAppender)(name As String) As T
    Return (From app As T In GetAppenders(Of T)() Where app.Name = name).FirstOrDefault()
  End Function

  Private Shared Function GetAppenders(Of T As IAppender)() As IEnumerable(Of T)
    ' Only appenders attached to the root logger are searched, and the cast assumes the
    ' repository is a log4net Hierarchy.
    Return CType(log4net.LogManager.GetRepository, log4net.Repository.Hierarchy.Hierarchy).Root.Appenders.OfType(Of T)()
  End Function

  Private Shared Sub SetLevel(name As String, level As Level)
    ' Only loggers not yet in the hierarchy get these defaults; a logger already declared in the
    ' configuration file keeps its own level.
    If log4net.LogManager.Exists(name) Is Nothing Then
      SetLevel(log4net.LogManager.GetLogger(name), level)
    End If
  End Sub

  Private Shared Sub SetLevel(log As log4net.ILog, level As Level)
    CType(log.Logger, log4net.Repository.Hierarchy.Logger).Level = level
  End Sub
End Class

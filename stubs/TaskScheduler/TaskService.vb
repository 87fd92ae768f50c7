' Stand-in for the Windows Task Scheduler 2.0 COM service "Schedule.Service", which this machine
' does not have. CreateObject finds it by its ProgId in the program's folder. It keeps tasks as
' Windows does: the tasks of folder "\X" are XML files under %windir%\System32\Tasks\X, the root
' "\" is System32\Tasks itself. Nothing runs the tasks. Only the members Terra calls are here.
<ProgId("Schedule.Service")>
Public Class TaskService
    Private tasksRoot As String

    Public Sub Connect()
        tasksRoot = Path.Combine(Environment.GetEnvironmentVariable("windir"), "System32", "Tasks")
    End Sub

    Public Function GetFolder(ByVal folderPath As String) As TaskFolder
        Dim folder As String = Path.Combine(tasksRoot, folderPath.Trim("\"c).Replace("\"c, Path.DirectorySeparatorChar))
        ' A missing folder throws FileNotFoundException here, whereas the real service reports the
        ' missing path as a COM error.
        If Not Directory.Exists(folder) Then Throw New FileNotFoundException("Task folder not found: " & folderPath)
        Return New TaskFolder(folder)
    End Function

    Public Function NewTask(ByVal flags As Integer) As TaskDefinition
        Return New TaskDefinition()
    End Function
End Class

Public Class TaskFolder
    Private ReadOnly folder As String

    Friend Sub New(ByVal folder As String)
        Me.folder = folder
    End Sub

    ' Terra passes flags 6 (create or update): the task file is written, or replaced when a task
    ' of that name is there already.
    Public Sub RegisterTaskDefinition(ByVal name As String, ByVal definition As TaskDefinition, ByVal flags As Integer,
                                      Optional ByVal userId As Object = Nothing, Optional ByVal password As Object = Nothing,
                                      Optional ByVal logonType As Integer = 0)
        ' The flags, userId, password and logonType are ignored, and any file of that name is
        ' simply replaced. The real call uses them to choose between create and update and to set
        ' the run account, and it returns the registered task.
        definition.ToXml().Save(Path.Combine(folder, name))
    End Sub
End Class

Public Class TaskDefinition
    Public ReadOnly Property RegistrationInfo As New RegistrationInfo
    Public ReadOnly Property Principal As New Principal
    Public ReadOnly Property Settings As New TaskSettings
    Public ReadOnly Property Triggers As New TriggerCollection
    Public ReadOnly Property Actions As New ActionCollection

    Friend Function ToXml() As XDocument
        Return <?xml version="1.0" encoding="utf-8"?>
               <Task version="1.2">
                   <RegistrationInfo>
                       <Description><%= RegistrationInfo.Description %></Description>
                       <Author><%= RegistrationInfo.Author %></Author>
                   </RegistrationInfo>
                   <Triggers>
                       <%= From t In Triggers Select
                           <TimeTrigger id=<%= t.Id %>>
                               <StartBoundary><%= t.StartBoundary %></StartBoundary>
                               <EndBoundary><%= t.EndBoundary %></EndBoundary>
                               <Enabled><%= t.Enabled %></Enabled>
                           </TimeTrigger> %>
                   </Triggers>
                   <Principals>
                       <Principal>
                           <LogonType><%= Principal.LogonType %></LogonType>
                       </Principal>
                   </Principals>
                   <Settings>
                       <Enabled><%= Settings.Enabled %></Enabled>
                       <StartWhenAvailable><%= Settings.StartWhenAvailable %></StartWhenAvailable>
                       <Hidden><%= Settings.Hidden %></Hidden>
                       <WakeToRun><%= Settings.WakeToRun %></WakeToRun>
                   </Settings>
                   <Actions>
                       <%= From a In Actions Select
                           <Exec>
                               <Command><%= a.Path %></Command>
                               <Arguments><%= a.Arguments %></Arguments>
                           </Exec> %>
                   </Actions>
               </Task>
    End Function
End Class

Public Class RegistrationInfo
    Public Property Description As String
    Public Property Author As String
End Class

Public Class Principal
    Public Property LogonType As Integer
End Class

Public Class TaskSettings
    Public Property Enabled As Boolean
    Public Property StartWhenAvailable As Boolean
    Public Property Hidden As Boolean
    Public Property WakeToRun As Boolean
End Class

Public Class Trigger
    Public Property StartBoundary As String
    Public Property EndBoundary As String
    Public Property Id As String
    Public Property Enabled As Boolean
End Class

' Terra creates type 1 (time) only.
Public Class TriggerCollection
    Inherits List(Of Trigger)

    ''' <summary>
    ''' The type is ignored, so every trigger becomes a Trigger and is saved as a TimeTrigger. The
    ''' real collection creates a trigger of the requested kind.
    ''' </summary>
    Public Function Create(ByVal type As Integer) As Trigger
        Dim created As New Trigger
        Add(created)
        Return created
    End Function
End Class

Public Class ExecAction
    Public Property Path As String
    Public Property Arguments As String
End Class

' Terra creates type 0 (execute a program) only.
Public Class ActionCollection
    Inherits List(Of ExecAction)

    Public Function Create(ByVal type As Integer) As ExecAction
        Dim created As New ExecAction
        Add(created)
        Return created
    End Function
End Class

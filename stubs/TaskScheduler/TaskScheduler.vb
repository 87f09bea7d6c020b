' STAND-IN for the Windows Task Scheduler library (namespace TaskScheduler), which needs Windows.
' It has only the members that OU Passwords calls. Each task is a small text file of Key=Value
' lines, <name>.job, in one folder: $SCHEDULED_TASKS_DIR, or Tasks in the temp folder.

''' <summary>The scheduler service: the folder that holds the task files.</summary>
Public Class ScheduledTasks
    Implements IDisposable

    Public Shared ReadOnly Property Folder() As String
        Get
            Dim dir As String = Environment.GetEnvironmentVariable("SCHEDULED_TASKS_DIR")
            If String.IsNullOrEmpty(dir) Then dir = IO.Path.Combine(IO.Path.GetTempPath(), "Tasks")
            Return dir
        End Get
    End Property

    ''' <summary>A new, unsaved task. Fails when a task of that name exists.</summary>
    Public Function CreateTask(ByVal name As String) As Task
        If IO.File.Exists(Task.FileOf(name)) Then Throw New ArgumentException("The task " & name & " already exists.")
        Return New Task(name)
    End Function

    ''' <summary>The saved task of that name, or Nothing.</summary>
    Public Function OpenTask(ByVal name As String) As Task
        If Not IO.File.Exists(Task.FileOf(name)) Then Return Nothing
        Dim t As New Task(name)
        For Each line As String In IO.File.ReadAllLines(Task.FileOf(name))
            Dim kv() As String = line.Split(New Char() {"="c}, 2)
            Select Case kv(0)
                Case "ApplicationName" : t.ApplicationName = kv(1)
                Case "Parameters" : t.Parameters = kv(1)
                Case "WorkingDirectory" : t.WorkingDirectory = kv(1)
                Case "Comment" : t.Comment = kv(1)
                Case "MaxRunTime" : t.MaxRunTime = TimeSpan.Parse(kv(1))
                Case "Priority" : t.Priority = CType([Enum].Parse(GetType(Diagnostics.ProcessPriorityClass), kv(1)), Diagnostics.ProcessPriorityClass)
                Case "Trigger"
                    Dim hm() As String = kv(1).Replace("Daily ", "").Split(":"c)
                    t.Triggers.Add(New DailyTrigger(CShort(hm(0)), CShort(hm(1))))
            End Select
        Next
        Return t
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class

Public Class Task

    Public ReadOnly Name As String
    Public Property ApplicationName As String = ""
    Public Property Parameters As String = ""
    Public Property WorkingDirectory As String = ""
    Public Property Comment As String = ""
    Public Property MaxRunTime As TimeSpan = TimeSpan.FromHours(72)
    Public Property Priority As Diagnostics.ProcessPriorityClass = Diagnostics.ProcessPriorityClass.Normal
    Public ReadOnly Triggers As New List(Of DailyTrigger)

    Friend Sub New(ByVal name As String)
        Me.Name = name
    End Sub

    Friend Shared Function FileOf(ByVal name As String) As String
        Return IO.Path.Combine(ScheduledTasks.Folder, name & ".job")
    End Function

    Public Overrides Function ToString() As String
        Dim text As New Text.StringBuilder
        text.AppendLine("ApplicationName=" & ApplicationName)
        text.AppendLine("Parameters=" & Parameters)
        text.AppendLine("WorkingDirectory=" & WorkingDirectory)
        text.AppendLine("Comment=" & Comment)
        text.AppendLine("MaxRunTime=" & MaxRunTime.ToString())
        text.AppendLine("Priority=" & Priority.ToString())
        For Each trigger As DailyTrigger In Triggers
            text.AppendLine("Trigger=" & trigger.ToString())
        Next
        Return text.ToString()
    End Function

    Public Sub Save()
        IO.Directory.CreateDirectory(ScheduledTasks.Folder)
        IO.File.WriteAllText(FileOf(Name), ToString())
    End Sub

    ''' <summary>Shows the task's properties in a plain dialog.</summary>
    Public Function DisplayPropertySheet() As Boolean
        Windows.Forms.MessageBox.Show(ToString(), Name & " Properties")
        Return True
    End Function

End Class

''' <summary>Starts the task every day at the given time.</summary>
Public Class DailyTrigger

    Public ReadOnly StartHour As Short
    Public ReadOnly StartMinute As Short

    Public Sub New(ByVal hour As Short, ByVal minute As Short)
        StartHour = hour
        StartMinute = minute
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("Daily {0:00}:{1:00}", StartHour, StartMinute)
    End Function

End Class

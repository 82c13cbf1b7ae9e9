' Tracker settings with defaults: relative template and output paths, start points, poll interval,
' history size, retry limit and log level; the install path starts empty.
Namespace Services

Public Class TrackerConfig
    Public Property WotInstallPath As String = String.Empty
    Public Property Template As String = "templates\onslaught-template.html"
    Public Property Output As String = "onslaught-widget.html"
    Public Property StartPoints As Integer = 0
    Public Property PollInterval As Double = 15.0
    Public Property HistorySize As Integer = 5
    Public Property MaxRetries As Integer = 12
    Public Property LogLevel As String = "INFO"


End Class

End Namespace

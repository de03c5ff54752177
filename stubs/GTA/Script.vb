' Stand-in for the game's script hook: the base of every script, its key bindings, ticks and settings.
Imports System.IO
Imports System.Windows.Forms

Public Class Script
    Friend ReadOnly Bindings As New List(Of KeyValuePair(Of Keys, Action))
    Public ReadOnly Settings As SettingsFile

    Public Event Tick As EventHandler

    ''' <summary>Registers the script with the game, as the hook does for each script it creates.</summary>
    Public Sub New()
        Settings = New SettingsFile(Path.ChangeExtension(Me.GetType().Assembly.Location, ".ini"))
        Game.Scripts.Add(Me)
    End Sub

    Public ReadOnly Property Player As Player
        Get
            Return Game.LocalPlayer
        End Get
    End Property

    Public Sub BindKey(key As Keys, handler As Action)
        Bindings.Add(New KeyValuePair(Of Keys, Action)(key, handler))
    End Sub

    Public Function Exists(ped As Ped) As Boolean
        Return ped IsNot Nothing
    End Function

    Public Function Exists(obj As [Object]) As Boolean
        Return World.Objects.Contains(obj)
    End Function

    Public Sub Wait(ms As Integer)
        Threading.Thread.Sleep(ms)
    End Sub

    Friend Sub RaiseTick()
        RaiseEvent Tick(Me, EventArgs.Empty)
    End Sub
End Class

''' <summary>The ini file beside a script's assembly: "name=value" lines under "[section]" headers.</summary>
Public Class SettingsFile
    Private ReadOnly FileName As String

    Public Sub New(fileName As String)
        Me.FileName = fileName
    End Sub

    Public Function GetValueKey(name As String, section As String, defaultValue As Keys) As Keys
        If Not File.Exists(FileName) Then Return defaultValue
        Dim currentSection As String = ""
        Dim value As Keys
        For Each line As String In File.ReadAllLines(FileName)
            line = line.Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                currentSection = line.Substring(1, line.Length - 2).Trim()
            ElseIf String.Equals(currentSection, section, StringComparison.OrdinalIgnoreCase) AndAlso line.Contains("=") Then
                Dim parts As String() = line.Split({"="c}, 2)
                If String.Equals(parts(0).Trim(), name, StringComparison.OrdinalIgnoreCase) AndAlso
                    [Enum].TryParse(parts(1).Trim(), True, value) Then Return value
            End If
        Next
        Return defaultValue
    End Function
End Class

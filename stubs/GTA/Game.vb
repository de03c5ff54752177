' Stand-in for the game's side: the loaded scripts, the player, the game keys held, key presses, ticks and natives.
Imports System.Windows.Forms

Public NotInheritable Class Game
    Public Shared ReadOnly Scripts As New List(Of Script)
    Public Shared ReadOnly HeldKeys As New HashSet(Of GameKey)
    Public Shared LocalPlayer As New Player

    Public Shared Function isGameKeyPressed(key As GameKey) As Boolean
        Return HeldKeys.Contains(key)
    End Function

    ''' <summary>Runs the handlers bound to the key in every loaded script.</summary>
    Public Shared Sub PressKey(key As Keys)
        For Each script As Script In Scripts.ToArray()
            For Each binding In script.Bindings.Where(Function(b) b.Key = key).ToArray()
                binding.Value.Invoke()
            Next
        Next
    End Sub

    ''' <summary>One game tick: raises Tick on every loaded script.</summary>
    Public Shared Sub RunTick()
        For Each script As Script In Scripts.ToArray()
            script.RaiseTick()
        Next
    End Sub
End Class

Public Enum GameKey
    Enter = 8
    Aim = 9
    Cover = 87
End Enum

Namespace Native
    Public NotInheritable Class [Function]
        ''' <summary>Answers IS_CHAR_PLAYING_ANIM (ped, animation set, animation name); no other native is served.</summary>
        Public Shared Function [Call](Of T)(name As String, ParamArray args As Object()) As T
            If name <> "IS_CHAR_PLAYING_ANIM" Then Throw New NotSupportedException(name)
            Dim ped As Ped = args(0)
            Return CType(CObj(ped.AnimationSet = args(1) AndAlso ped.AnimationName = args(2)), T)
        End Function
    End Class
End Namespace

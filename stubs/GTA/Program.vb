' Stand-in for the game: a console that loads script assemblies as the script hook does and plays the game's
' part from typed commands, printing every object in the world after each one.
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Creates every exported Script subclass from the assemblies named as arguments; Script's
''' constructor adds each to Game.Scripts. It then applies console commands until end of input or
''' "quit", printing the world after each accepted command and the usage text otherwise.
''' </summary>
Friend Module Program
    Private Const Usage As String = "usage: weapon NAME AMMO | press KEY | hold GAMEKEY | release GAMEKEY | tick | " &
        "vehicle on|off | dead on|off | anim SET NAME | anim off | quit"

    Sub Main(args As String())
        For Each file As String In args
            For Each type As Type In Assembly.LoadFrom(file).GetExportedTypes()
                If type.IsSubclassOf(GetType(Script)) Then
                    Activator.CreateInstance(type)
                    Console.WriteLine("loaded " & type.Name)
                End If
            Next
        Next
        Dim line As String = Console.ReadLine()
        Do Until line Is Nothing OrElse line.Trim() = "quit"
            If Run(line.Split(New Char() {}, StringSplitOptions.RemoveEmptyEntries)) Then
                ShowWorld()
            Else
                Console.WriteLine(Usage)
            End If
            line = Console.ReadLine()
        Loop
    End Sub

    Private Function Run(words As String()) As Boolean
        Dim ped As Ped = Game.LocalPlayer.Character
        Dim weapon As Weapon, ammo As Integer, key As Keys, gameKey As GameKey
        Select Case If(words.Length > 0, words(0), "") & "/" & words.Length
            Case "weapon/3"
                If Not [Enum].TryParse(words(1), weapon) OrElse Not [Enum].IsDefined(GetType(Weapon), weapon) OrElse
                    Not Integer.TryParse(words(2), ammo) Then Return False
                ped.Weapons.Current = New HeldWeapon With {.Type = weapon, .Ammo = ammo}
            Case "press/2"
                If Not [Enum].TryParse(words(1), key) Then Return False
                Game.PressKey(key)
            Case "hold/2", "release/2"
                If Not [Enum].TryParse(words(1), gameKey) OrElse Not [Enum].IsDefined(GetType(GameKey), gameKey) Then Return False
                If words(0) = "hold" Then Game.HeldKeys.Add(gameKey) Else Game.HeldKeys.Remove(gameKey)
            Case "tick/1"
                Game.RunTick()
            Case "vehicle/2", "dead/2"
                If words(1) <> "on" AndAlso words(1) <> "off" Then Return False
                If words(0) = "vehicle" Then ped.isInVehicle = (words(1) = "on") Else ped.isDead = (words(1) = "on")
            Case "anim/3"
                ped.AnimationSet = words(1)
                ped.AnimationName = words(2)
            Case "anim/2"
                If words(1) <> "off" Then Return False
                ped.AnimationSet = Nothing
                ped.AnimationName = Nothing
            Case Else
                Return False
        End Select
        Return True
    End Function

    Private Sub ShowWorld()
        If World.Objects.Count = 0 Then Console.WriteLine("(no objects)")
        For Each obj As [Object] In World.Objects
            Console.WriteLine("{0} {1} on {2} offset {3} rotation {4}", obj.Model, If(obj.Visible, "visible", "hidden"),
                              obj.AttachedBone, obj.Offset, obj.Rotation)
        Next
    End Sub
End Module

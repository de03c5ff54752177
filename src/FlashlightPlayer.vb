' Attaches a light_1 object to the player's right hand, with a position and rotation chosen per
' weapon, and deletes, hides or shows it as the player's state changes. Two bound keys drive it:
' one flips the flash flag and fits a light at once, and the other fits a single light without
' touching the flag. On each tick, while the flag is on, a fresh press of Aim or Enter without
' Cover deletes all light_1 objects and calls FitFlashlight; while the flag is off, those keys
' only delete. Later in the same tick, death and an empty weapon delete every light, and vehicle
' and cellphone animation checks set visibility. Lights are found by model name through
' World.GetAllObjects, so no reference to a created light is kept between calls.
Imports GTA
Imports GTA.Native
Imports System.Windows.Forms

''' <summary>
''' Every light this class handles is looked up by the model name light_1, so any such object in the
''' world is deleted, hidden or shown along with the player's light, whether or not this class
''' created it.
''' </summary>
Public Class FlashlightPlayer
    Inherits Script

    ''' <summary>
    ''' The only state kept between key presses and ticks. True means the tick handler refits the
    ''' light whenever Aim or Enter is pressed.
    ''' </summary>
    Private flash As Boolean = False
    ' Whether Aim and Enter (without Cover) were held at the last tick, so a refit comes once a press.
    Private aimHeld As Boolean = False
    Private enterHeld As Boolean = False

#Region "Properly Class"
    ''' <summary>
    ''' Binds the two keys read from the settings under SETTINGS, falling back to U for the toggle
    ''' and O for a single fit when no value is set. The Tick handler is wired separately through
    ''' Handles Me.Tick.
    ''' </summary>
    Public Sub New()
        BindKey(Settings.GetValueKey("Flashlight", "SETTINGS", Keys.U), AddressOf ToggleFlashlight)
        BindKey(Settings.GetValueKey("Flashlight Once", "SETTINGS", Keys.O), AddressOf FlashlightOnce)
    End Sub
    ''' <summary>
    ''' Toggle handler. Turning on deletes every light_1 object and fits a light for the current weapon
    ''' at once. Turning off deletes every light_1 object.
    ''' </summary>
    Private Sub ToggleFlashlight()
        ' The flag flips before the weapon is checked. With a weapon that has no branch below, no
        ' light is created but the toggle is still on, so the next Aim or Enter press tries again
        ' through FitFlashlight.
        flash = Not flash

        ' Every old light is deleted before the new one is fitted, so the new one is the only
        ' light_1 object on the hand. Without this step, a light left by FlashlightOnce while the
        ' toggle was off would stay beside the new one.
        If flash Then
            For Each obj As GTA.Object In World.GetAllObjects("light_1")
                If Exists(obj) AndAlso obj IsNot Nothing Then
                    obj.Delete()
                End If
            Next obj
            ' At most one of these locals is assigned per call, because the stored weapon can
            ' match only one branch. Each branch attaches its light and leaves it in the world,
            ' and later code finds it again by model name.
            Dim Dude As GTA.Ped
            Dim CurrentWeapon As GTA.Weapon
            Dim light As GTA.Object

            Dim light2 As GTA.Object
            Dim light3 As GTA.Object
            Dim light4 As GTA.Object
            Dim light5 As GTA.Object
            Dim light6 As GTA.Object
            Dim light7 As GTA.Object
            Dim light8 As GTA.Object
            Dim light9 As GTA.Object
            Dim light10 As GTA.Object
            Dim light11 As GTA.Object

            ' The weapon is read once here, so every branch below compares the same value.
            ' Switching weapons during one branch's wait cannot make a second branch fire in the
            ' same call.
            CurrentWeapon = Player.Character.Weapons.Current
            Dude = Player.Character

            ' When the player ped check fails, nothing is created, but flash has already flipped
            ' to True.
            If Exists(Dude) AndAlso (Not Dude Is Nothing) Then
                ' The Glock branch shows the pattern every branch follows: create light_1 at the
                ' ped's position, hide it, attach it to the right-hand bone with an offset and
                ' rotation, wait 100 ms, then show it. For the Glock the offset is (-0.22, -0.012,
                ' 0.0) and the rotation (0, 0.07, 0). FitFlashlight holds the same numbers, so an
                ' offset changed here must be changed there too for both paths to place the light
                ' alike.
                If (CurrentWeapon = GTA.Weapon.Handgun_Glock) Then
                    light = World.CreateObject("light_1", Dude.Position)
                    If Exists(light) AndAlso (Not light Is Nothing) Then
                        ' The light stays hidden while it is still at the ped's position, through
                        ' the attach and the 100 ms wait, so it appears only once it sits on the
                        ' hand.
                        light.Visible = False
                        light.AttachToPed(Dude, Bone.RightHand, New Vector3(-0.22, -0.012, 0.0), New Vector3(0, 0.07, 0))
                        Wait(100)
                        light.Visible = True
                    Else
                        ' When the first created object does not exist, one more object is created
                        ' with the same steps. If that also fails, no light is fitted and nothing
                        ' else is tried.
                        light = World.CreateObject("light_1", Dude.Position)
                        If Exists(light) AndAlso (Not light Is Nothing) Then
                            light.Visible = False
                            light.AttachToPed(Dude, Bone.RightHand, New Vector3(-0.22, -0.012, 0.0), New Vector3(0, 0.07, 0))
                            Wait(100)
                            light.Visible = True
                        End If
                    End If
                End If
                ' The Desert Eagle keeps the Glock's rotation, (0, 0.07, 0), with the offset moved
                ' to (-0.2, -0.021, 0.0).
                If (CurrentWeapon = GTA.Weapon.Handgun_DesertEagle) Then
                    light2 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light2) AndAlso (Not light2 Is Nothing) Then
                        light2.Visible = False
                        light2.AttachToPed(Dude, Bone.RightHand, New Vector3(-0.2, -0.021, 0.0), New Vector3(0, 0.07, 0))
                        Wait(100)
                        light2.Visible = True
                    Else
                        light2 = World.CreateObject("light_1", Dude.Position)
                        If Exists(light2) AndAlso (Not light2 Is Nothing) Then
                            light2.Visible = False
                            light2.AttachToPed(Dude, Bone.RightHand, New Vector3(-0.2, -0.021, 0.0), New Vector3(0, 0.07, 0))
                            Wait(100)
                            light2.Visible = True
                        End If
                    End If
                End If
                ' The MP5 offset (0.028, 0.0, -0.005) shares its x and z values with the M4 branch
                ' below; only y and the rotation differ.
                If (CurrentWeapon = GTA.Weapon.SMG_MP5) Then
                    light8 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light8) AndAlso (Not light8 Is Nothing) Then
                        light8.Visible = False
                        light8.AttachToPed(Dude, Bone.RightHand, New Vector3(0.028, 0.0, -0.005), New Vector3(0, 0.0, -0.03))
                        Wait(100)
                        light8.Visible = True
                    Else
                        light8 = World.CreateObject("light_1", Dude.Position)
                        If Exists(light8) AndAlso (Not light8 Is Nothing) Then
                            light8.Visible = False
                            light8.AttachToPed(Dude, Bone.RightHand, New Vector3(0.028, 0.0, -0.005), New Vector3(0, 0.0, -0.03))
                            Wait(100)
                            light8.Visible = True
                        End If
                    End If
                End If

                If (CurrentWeapon = GTA.Weapon.SMG_Uzi) Then
                    light7 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light7) AndAlso (Not light7 Is Nothing) Then
                        light7.Visible = False
                        light7.AttachToPed(Dude, Bone.RightHand, New Vector3(-0.25, -0.1, 0.0), New Vector3(0, -0.09, 0.18))
                        Wait(100)
                        light7.Visible = True
                    Else
                        light7 = World.CreateObject("light_1", Dude.Position)
                        If Exists(light7) AndAlso (Not light7 Is Nothing) Then
                            light7.Visible = False
                            light7.AttachToPed(Dude, Bone.RightHand, New Vector3(-0.25, -0.1, 0.0), New Vector3(0, -0.09, 0.18))
                            Wait(100)
                            light7.Visible = True
                        End If
                    End If
                End If
                ' The two shotgun branches share a third rotation value of -0.015 but differ in
                ' offset: (0.29, 0.0, -0.04) here against (0.1, 0.0, -0.05) for the basic shotgun.
                If (CurrentWeapon = GTA.Weapon.Shotgun_Baretta) Then
                    light6 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light6) AndAlso (Not light6 Is Nothing) Then
                        light6.Visible = False
                        light6.AttachToPed(Dude, Bone.RightHand, New Vector3(0.29, 0.0, -0.04), New Vector3(0, 0.065, -0.015))
                        Wait(100)
                        light6.Visible = True
                    Else
                        light6 = World.CreateObject("light_1", Dude.Position)
                        If Exists(light6) AndAlso (Not light6 Is Nothing) Then
                            light6.Visible = False
                            light6.AttachToPed(Dude, Bone.RightHand, New Vector3(0.29, 0.0, -0.04), New Vector3(0, 0.065, -0.015))
                            Wait(100)
                            light6.Visible = True
                        End If
                    End If
                End If
                If (CurrentWeapon = GTA.Weapon.Shotgun_Basic) Then
                    light5 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light5) AndAlso (Not light5 Is Nothing) Then
                        light5.Visible = False
                        light5.AttachToPed(Dude, Bone.RightHand, New Vector3(0.1, 0.0, -0.05), New Vector3(0, 0.09, -0.015))
                        Wait(100)
                        light5.Visible = True
                    Else
                        light5 = World.CreateObject("light_1", Dude.Position)
                        If Exists(light5) AndAlso (Not light5 Is Nothing) Then
                            light5.Visible = False
                            light5.AttachToPed(Dude, Bone.RightHand, New Vector3(0.1, 0.0, -0.05), New Vector3(0, 0.09, -0.015))
                            Wait(100)
                            light5.Visible = True
                        End If
                    End If
                End If

                ' The M4 and AK47 branches use the same rotation, (0, 0.1, -0.04), and differ in
                ' their x and y offsets: (0.028, 0.02) here against (0.1, 0.0) for the AK47.
                If (CurrentWeapon = GTA.Weapon.Rifle_M4) Then
                    light9 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light9) AndAlso (Not light9 Is Nothing) Then
                        light9.Visible = False
                        light9.AttachToPed(Dude, Bone.RightHand, New Vector3(0.028, 0.02, -0.005), New Vector3(0, 0.1, -0.04))
                        Wait(100)
                        light9.Visible = True
                    Else
                        light9 = World.CreateObject("light_1", Dude.Position)
                        If Exists(light9) AndAlso (Not light9 Is Nothing) Then
                            light9.Visible = False
                            light9.AttachToPed(Dude, Bone.RightHand, New Vector3(0.028, 0.02, -0.005), New Vector3(0, 0.1, -0.04))
                            Wait(100)
                            light9.Visible = True
                        End If
                    End If
                End If
                If (CurrentWeapon = GTA.Weapon.Rifle_AK47) Then
                    light3 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light3) AndAlso (Not light3 Is Nothing) Then
                        light3.Visible = False
                        light3.AttachToPed(Dude, Bone.RightHand, New Vector3(0.1, 0.0, -0.005), New Vector3(0, 0.1, -0.04))
                        Wait(100)
                        light3.Visible = True
                    Else
                        light3 = World.CreateObject("light_1", Dude.Position)
                        If Exists(light3) AndAlso (Not light3 Is Nothing) Then
                            light3.Visible = False
                            light3.AttachToPed(Dude, Bone.RightHand, New Vector3(0.1, 0.0, -0.005), New Vector3(0, 0.1, -0.04))
                            Wait(100)
                            light3.Visible = True
                        End If
                    End If
                End If
                ' The two sniper branches use the same offset and rotation, so both rifles place
                ' the light at the same point. A change to one does not carry over to the other
                ' unless both are edited.
                If (CurrentWeapon = GTA.Weapon.SniperRifle_M40A1) Then
                    light11 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light11) AndAlso (Not light11 Is Nothing) Then
                        light11.Visible = False
                        light11.AttachToPed(Dude, Bone.RightHand, New Vector3(0.028, -0.015, -0.005), New Vector3(0, 0.0, 0.0))
                        Wait(100)
                        light11.Visible = True
                    Else
                        light11 = World.CreateObject("light_1", Dude.Position)
                        If Exists(light11) AndAlso (Not light11 Is Nothing) Then
                            light11.Visible = False
                            light11.AttachToPed(Dude, Bone.RightHand, New Vector3(0.028, -0.015, -0.005), New Vector3(0, 0.0, 0.0))
                            Wait(100)
                            light11.Visible = True
                        End If
                    End If
                End If
                If (CurrentWeapon = GTA.Weapon.SniperRifle_Basic) Then
                    light10 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light10) AndAlso (Not light10 Is Nothing) Then
                        light10.Visible = False
                        light10.AttachToPed(Dude, Bone.RightHand, New Vector3(0.028, -0.015, -0.005), New Vector3(0, 0.0, 0.0))
                        Wait(100)
                        light10.Visible = True
                    Else
                        light10 = World.CreateObject("light_1", Dude.Position)
                        If Exists(light10) AndAlso (Not light10 Is Nothing) Then
                            light10.Visible = False
                            light10.AttachToPed(Dude, Bone.RightHand, New Vector3(0.028, -0.015, -0.005), New Vector3(0, 0.0, 0.0))
                            Wait(100)
                            light10.Visible = True
                        End If
                    End If
                End If
                ' This is the last branch. The branches are separate If blocks rather than ElseIf,
                ' but since CurrentWeapon holds one value, at most one of them runs.
                If (CurrentWeapon = GTA.Weapon.Heavy_RocketLauncher) Then
                    light4 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light4) AndAlso (Not light4 Is Nothing) Then
                        light4.Visible = False
                        light4.AttachToPed(Dude, Bone.RightHand, New Vector3(-0.07, 0.0, 0.05), New Vector3(0, 0.0, 0.0))
                        Wait(100)
                        light4.Visible = True
                    Else
                        light4 = World.CreateObject("light_1", Dude.Position)
                        If Exists(light4) AndAlso (Not light4 Is Nothing) Then
                            light4.Visible = False
                            light4.AttachToPed(Dude, Bone.RightHand, New Vector3(-0.07, 0.0, 0.05), New Vector3(0, 0.0, 0.0))
                            Wait(100)
                            light4.Visible = True
                        End If
                    End If
                End If
            End If
        Else
            ' Turning off deletes the lights only here. No light is recreated until flash is True
            ' again or FlashlightOnce runs.
            For Each obj As GTA.Object In World.GetAllObjects("light_1")
                If Exists(obj) Then
                    obj.Delete()
                End If
            Next
        End If
    End Sub
#End Region

#Region "Permenant Light"
    ''' <summary>
    ''' Runs every script tick in a fixed order: key presses, then the held flags, then the death,
    ''' vehicle, visibility and ammo checks. Because FitFlashlight waits 1000 ms, a tick that refits
    ''' a light runs its later checks only after that wait.
    ''' </summary>
    Private Sub FlashlightPlayer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Tick
        ' When Aim and Enter are both newly pressed on the same tick, both branches run. The Enter
        ' branch deletes the light the Aim branch just fitted and fits another, so the tick waits
        ' about 2000 ms and ends with one light.
        If flash Then
            'Player Controls
            If Game.isGameKeyPressed(GameKey.Aim) AndAlso Not Game.isGameKeyPressed(GameKey.Cover) AndAlso Not aimHeld Then
                ' Aim without Cover. On the tick the key is pressed, all lights are deleted and one
                ' new light is fitted. Deleting first keeps more than one light from piling up on the
                ' hand.
                For Each obj As GTA.Object In World.GetAllObjects("light_1")
                    If Exists(obj) AndAlso obj IsNot Nothing Then
                        obj.Delete()
                    End If
                Next obj
                ' FitFlashlight waits 1000 ms before it shows the light.
                FitFlashlight()
            End If
            If Game.isGameKeyPressed(GameKey.Enter) AndAlso Not Game.isGameKeyPressed(GameKey.Cover) AndAlso Not enterHeld Then
                For Each obj As GTA.Object In World.GetAllObjects("light_1")
                    If Exists(obj) AndAlso obj IsNot Nothing Then
                        obj.Delete()
                    End If
                Next obj
                FitFlashlight()
            End If
        End If
        ' With the toggle off there is no held check. While Aim or Enter is held without Cover,
        ' every light_1 object is deleted on each tick, including a light fitted by
        ' FlashlightOnce.
        If flash = False Then
            'Player Controls
            If Game.isGameKeyPressed(GameKey.Aim) AndAlso Not Game.isGameKeyPressed(GameKey.Cover) Then
                For Each obj As GTA.Object In World.GetAllObjects("light_1")
                    If Exists(obj) AndAlso obj IsNot Nothing Then
                        obj.Delete()
                    End If
                Next obj
            End If
            If Game.isGameKeyPressed(GameKey.Enter) AndAlso Not Game.isGameKeyPressed(GameKey.Cover) Then
                For Each obj As GTA.Object In World.GetAllObjects("light_1")
                    If Exists(obj) AndAlso obj IsNot Nothing Then
                        obj.Delete()
                    End If
                Next obj
            End If
        End If
        ' These flags are updated after both blocks, whatever the value of flash. For example,
        ' holding Aim while toggling on already sets aimHeld to True, so no refit comes until Aim
        ' is released for a tick and pressed again.
        aimHeld = Game.isGameKeyPressed(GameKey.Aim) AndAlso Not Game.isGameKeyPressed(GameKey.Cover)
        enterHeld = Game.isGameKeyPressed(GameKey.Enter) AndAlso Not Game.isGameKeyPressed(GameKey.Cover)

        'The Ped who has the light is dead
        If Player.Character.isDead Then
            ' Death deletes the lights but leaves flash as it is. With the toggle on, the next
            ' fresh Aim or Enter press after respawn fits a new light.
            For Each obj As GTA.Object In World.GetAllObjects("light_1")
                If Exists(obj) AndAlso obj IsNot Nothing Then
                    obj.Delete()
                End If
            Next obj
        End If

        ' The two vehicle checks hide every light inside a vehicle and show it outside one. While
        ' the player is alive, the block after them sets visibility again, so that block's result
        ' is what stands at the end of the tick.
        If Player.Character.isInVehicle() Then
            For Each obj As GTA.Object In World.GetAllObjects("light_1")
                If Exists(obj) AndAlso obj IsNot Nothing Then
                    obj.Visible = False
                End If
            Next obj
        End If
        If Not Player.Character.isInVehicle() Then
            For Each obj As GTA.Object In World.GetAllObjects("light_1")
                If Exists(obj) AndAlso obj IsNot Nothing Then
                    obj.Visible = True
                End If
            Next obj
        End If

        'Invisible Light
        If Player.Character.isAlive Then
            ' While the player is alive, each light is shown only when none of the five cellphone
            ' animations checked below is playing and the player is not in a vehicle. In that case
            ' Continue For skips the hide at the end of the loop body.
            For Each obj As GTA.Object In World.GetAllObjects("light_1")
                If Exists(obj) AndAlso obj IsNot Nothing Then
                    If Not _
                        [Function].Call(Of Boolean)("IS_CHAR_PLAYING_ANIM", Player.Character, "cellphone",
                                                  "cell_text_to_ear") Then
                        If Not _
                            [Function].Call(Of Boolean)("IS_CHAR_PLAYING_ANIM", Player.Character, "cellphone",
                                                      "cellphone_talk") Then
                            If Not _
                                [Function].Call(Of Boolean)("IS_CHAR_PLAYING_ANIM", Player.Character, "cellphone",
                                                          "cellphone_text") Then
                                If Not _
                                    [Function].Call(Of Boolean)("IS_CHAR_PLAYING_ANIM", Player.Character, "cellphone",
                                                              "cellphone_out") Then
                                    If Not _
                                        [Function].Call(Of Boolean)("IS_CHAR_PLAYING_ANIM", Player.Character, "cellphone",
                                                                  "cellphone_in") Then
                                        If Not Player.Character.isInVehicle Then
                                            obj.Visible = True
                                            Continue For
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Reached when any of the five animations is playing or the player is in a
                    ' vehicle, so the light is hidden for that tick. It is shown again on a later
                    ' tick once all the checks pass.
                    obj.Visible = False
                End If
            Next obj
        End If

        'Has no bullets
        If Player.Character.Weapons.Current.Ammo <= 0 Then
            ' An ammo count of zero or less deletes every light. FitFlashlight does not check ammo,
            ' so a light refitted earlier in this tick on an empty weapon is deleted here in the
            ' same tick.
            For Each obj As GTA.Object In World.GetAllObjects("light_1")
                ' This check also runs while the toggle is off, so a FlashlightOnce light on a
                ' weapon with no ammo is removed on the next tick.
                If Exists(obj) AndAlso obj IsNot Nothing Then
                    obj.Delete()
                End If
            Next obj
        End If
    End Sub
#End Region

#Region "Flashlight Once"
    ''' <summary>
    ''' Bound to the second key. It clears old lights and fits one without touching flash. With the
    ''' toggle off, this light lasts until Aim or Enter is pressed without Cover, the player dies,
    ''' or the weapon runs out of ammo. With the toggle on, it is replaced on the next fresh press.
    ''' </summary>
    Private Sub FlashlightOnce()
        For Each obj As GTA.Object In World.GetAllObjects("light_1")
            If Exists(obj) AndAlso obj IsNot Nothing Then
                obj.Delete()
            End If
        Next obj

        ' Unlike the toggle path, which waits 100 ms, this fit waits 1000 ms before the light
        ' shows.
        FitFlashlight()
    End Sub

    ''' <summary>
    ''' Fits one light for the current weapon, using the same per-weapon offsets and rotations as
    ''' ToggleFlashlight. It deletes nothing itself, so callers must clear old lights first.
    ''' Unsupported weapons get no light.
    ''' </summary>
    Private Sub FitFlashlight()
        Dim Dude As GTA.Ped
        Dim CurrentWeapon As GTA.Weapon
        Dim light As GTA.Object

        Dim light2 As GTA.Object
        Dim light3 As GTA.Object
        Dim light4 As GTA.Object
        Dim light5 As GTA.Object
        Dim light6 As GTA.Object
        Dim light7 As GTA.Object
        Dim light8 As GTA.Object
        Dim light9 As GTA.Object
        Dim light10 As GTA.Object
        Dim light11 As GTA.Object

        ' The weapon is read before the ped check and used by every branch. A weapon change during
        ' the 1000 ms wait therefore has no effect on which branch ran, and it cannot start a
        ' second one.
        CurrentWeapon = Player.Character.Weapons.Current
        Dude = Player.Character

        ' Nothing is created when the player ped check fails. Callers have already deleted the old
        ' lights, so the player ends up with no light.
        If Exists(Dude) AndAlso (Not Dude Is Nothing) Then
            ' Same branch order, offsets and rotations as ToggleFlashlight. For the Glock, light_1
            ' is created at the ped's position, hidden, attached to the right hand at (-0.22,
            ' -0.012, 0.0) with rotation (0, 0.07, 0), then shown after 1000 ms.
            If (CurrentWeapon = GTA.Weapon.Handgun_Glock) Then
                light = World.CreateObject("light_1", Dude.Position)
                If Exists(light) AndAlso (Not light Is Nothing) Then
                    light.Visible = False
                    light.AttachToPed(Dude, Bone.RightHand, New Vector3(-0.22, -0.012, 0.0), New Vector3(0, 0.07, 0))
                    ' While the method waits here, a calling tick handler is held up too. Its
                    ' death, vehicle, visibility and ammo handling for that tick run only after
                    ' the light is shown.
                    Wait(1000)
                    light.Visible = True
                Else
                    ' Second attempt with the same steps when the first object does not exist. At
                    ' most two objects are created per call, and no further attempt follows.
                    light = World.CreateObject("light_1", Dude.Position)
                    If Exists(light) AndAlso (Not light Is Nothing) Then
                        light.Visible = False
                        light.AttachToPed(Dude, Bone.RightHand, New Vector3(-0.22, -0.012, 0.0), New Vector3(0, 0.07, 0))
                        Wait(1000)
                        light.Visible = True
                    End If
                End If
            End If
            If (CurrentWeapon = GTA.Weapon.Handgun_DesertEagle) Then
                light2 = World.CreateObject("light_1", Dude.Position)
                If Exists(light2) AndAlso (Not light2 Is Nothing) Then
                    light2.Visible = False
                    light2.AttachToPed(Dude, Bone.RightHand, New Vector3(-0.2, -0.021, 0.0), New Vector3(0, 0.07, 0))
                    Wait(1000)
                    light2.Visible = True
                Else
                    light2 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light2) AndAlso (Not light2 Is Nothing) Then
                        light2.Visible = False
                        light2.AttachToPed(Dude, Bone.RightHand, New Vector3(-0.2, -0.021, 0.0), New Vector3(0, 0.07, 0))
                        Wait(1000)
                        light2.Visible = True
                    End If
                End If
            End If
            If (CurrentWeapon = GTA.Weapon.SMG_MP5) Then
                light8 = World.CreateObject("light_1", Dude.Position)
                If Exists(light8) AndAlso (Not light8 Is Nothing) Then
                    light8.Visible = False
                    light8.AttachToPed(Dude, Bone.RightHand, New Vector3(0.028, 0.0, -0.005), New Vector3(0, 0.0, -0.03))
                    Wait(1000)
                    light8.Visible = True
                Else
                    light8 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light8) AndAlso (Not light8 Is Nothing) Then
                        light8.Visible = False
                        light8.AttachToPed(Dude, Bone.RightHand, New Vector3(0.028, 0.0, -0.005), New Vector3(0, 0.0, -0.03))
                        Wait(1000)
                        light8.Visible = True
                    End If
                End If
            End If

            If (CurrentWeapon = GTA.Weapon.SMG_Uzi) Then
                light7 = World.CreateObject("light_1", Dude.Position)
                If Exists(light7) AndAlso (Not light7 Is Nothing) Then
                    light7.Visible = False
                    light7.AttachToPed(Dude, Bone.RightHand, New Vector3(-0.25, -0.1, 0.0), New Vector3(0, -0.09, 0.18))
                    Wait(1000)
                    light7.Visible = True
                Else
                    light7 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light7) AndAlso (Not light7 Is Nothing) Then
                        light7.Visible = False
                        light7.AttachToPed(Dude, Bone.RightHand, New Vector3(-0.25, -0.1, 0.0), New Vector3(0, -0.09, 0.18))
                        Wait(1000)
                        light7.Visible = True
                    End If
                End If
            End If
            If (CurrentWeapon = GTA.Weapon.Shotgun_Baretta) Then
                light6 = World.CreateObject("light_1", Dude.Position)
                If Exists(light6) AndAlso (Not light6 Is Nothing) Then
                    light6.Visible = False
                    light6.AttachToPed(Dude, Bone.RightHand, New Vector3(0.29, 0.0, -0.04), New Vector3(0, 0.065, -0.015))
                    Wait(1000)
                    light6.Visible = True
                Else
                    light6 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light6) AndAlso (Not light6 Is Nothing) Then
                        light6.Visible = False
                        light6.AttachToPed(Dude, Bone.RightHand, New Vector3(0.29, 0.0, -0.04), New Vector3(0, 0.065, -0.015))
                        Wait(1000)
                        light6.Visible = True
                    End If
                End If
            End If
            If (CurrentWeapon = GTA.Weapon.Shotgun_Basic) Then
                light5 = World.CreateObject("light_1", Dude.Position)
                If Exists(light5) AndAlso (Not light5 Is Nothing) Then
                    light5.Visible = False
                    light5.AttachToPed(Dude, Bone.RightHand, New Vector3(0.1, 0.0, -0.05), New Vector3(0, 0.09, -0.015))
                    Wait(1000)
                    light5.Visible = True
                Else
                    light5 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light5) AndAlso (Not light5 Is Nothing) Then
                        light5.Visible = False
                        light5.AttachToPed(Dude, Bone.RightHand, New Vector3(0.1, 0.0, -0.05), New Vector3(0, 0.09, -0.015))
                        Wait(1000)
                        light5.Visible = True
                    End If
                End If
            End If

            If (CurrentWeapon = GTA.Weapon.Rifle_M4) Then
                light9 = World.CreateObject("light_1", Dude.Position)
                If Exists(light9) AndAlso (Not light9 Is Nothing) Then
                    light9.Visible = False
                    light9.AttachToPed(Dude, Bone.RightHand, New Vector3(0.028, 0.02, -0.005), New Vector3(0, 0.1, -0.04))
                    Wait(1000)
                    light9.Visible = True
                Else
                    light9 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light9) AndAlso (Not light9 Is Nothing) Then
                        light9.Visible = False
                        light9.AttachToPed(Dude, Bone.RightHand, New Vector3(0.028, 0.02, -0.005), New Vector3(0, 0.1, -0.04))
                        Wait(1000)
                        light9.Visible = True
                    End If
                End If
            End If
            If (CurrentWeapon = GTA.Weapon.Rifle_AK47) Then
                light3 = World.CreateObject("light_1", Dude.Position)
                If Exists(light3) AndAlso (Not light3 Is Nothing) Then
                    light3.Visible = False
                    light3.AttachToPed(Dude, Bone.RightHand, New Vector3(0.1, 0.0, -0.005), New Vector3(0, 0.1, -0.04))
                    Wait(1000)
                    light3.Visible = True
                Else
                    light3 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light3) AndAlso (Not light3 Is Nothing) Then
                        light3.Visible = False
                        light3.AttachToPed(Dude, Bone.RightHand, New Vector3(0.1, 0.0, -0.005), New Vector3(0, 0.1, -0.04))
                        Wait(1000)
                        light3.Visible = True
                    End If
                End If
            End If
            ' The M40A1 and basic sniper branches share offset (0.028, -0.015, -0.005) and a zero
            ' rotation, matching their ToggleFlashlight counterparts.
            If (CurrentWeapon = GTA.Weapon.SniperRifle_M40A1) Then
                light11 = World.CreateObject("light_1", Dude.Position)
                If Exists(light11) AndAlso (Not light11 Is Nothing) Then
                    light11.Visible = False
                    light11.AttachToPed(Dude, Bone.RightHand, New Vector3(0.028, -0.015, -0.005), New Vector3(0, 0.0, 0.0))
                    Wait(1000)
                    light11.Visible = True
                Else
                    light11 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light11) AndAlso (Not light11 Is Nothing) Then
                        light11.Visible = False
                        light11.AttachToPed(Dude, Bone.RightHand, New Vector3(0.028, -0.015, -0.005), New Vector3(0, 0.0, 0.0))
                        Wait(1000)
                        light11.Visible = True
                    End If
                End If
            End If
            If (CurrentWeapon = GTA.Weapon.SniperRifle_Basic) Then
                light10 = World.CreateObject("light_1", Dude.Position)
                If Exists(light10) AndAlso (Not light10 Is Nothing) Then
                    light10.Visible = False
                    light10.AttachToPed(Dude, Bone.RightHand, New Vector3(0.028, -0.015, -0.005), New Vector3(0, 0.0, 0.0))
                    Wait(1000)
                    light10.Visible = True
                Else
                    light10 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light10) AndAlso (Not light10 Is Nothing) Then
                        light10.Visible = False
                        light10.AttachToPed(Dude, Bone.RightHand, New Vector3(0.028, -0.015, -0.005), New Vector3(0, 0.0, 0.0))
                        Wait(1000)
                        light10.Visible = True
                    End If
                End If
            End If
            ' Last branch. Because each branch is a separate If on the one stored weapon, at most
            ' one branch runs per call.
            If (CurrentWeapon = GTA.Weapon.Heavy_RocketLauncher) Then
                light4 = World.CreateObject("light_1", Dude.Position)
                If Exists(light4) AndAlso (Not light4 Is Nothing) Then
                    light4.Visible = False
                    light4.AttachToPed(Dude, Bone.RightHand, New Vector3(-0.07, 0.0, 0.05), New Vector3(0, 0.0, 0.0))
                    Wait(1000)
                    light4.Visible = True
                Else
                    light4 = World.CreateObject("light_1", Dude.Position)
                    If Exists(light4) AndAlso (Not light4 Is Nothing) Then
                        light4.Visible = False
                        light4.AttachToPed(Dude, Bone.RightHand, New Vector3(-0.07, 0.0, 0.05), New Vector3(0, 0.0, 0.0))
                        Wait(1000)
                        light4.Visible = True
                    End If
                End If
            End If
        End If
    End Sub
#End Region

End Class

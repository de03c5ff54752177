' Keeps a light_2 world object attached to the player's right hand as a weapon light, placed from
' a per-weapon table of offsets and rotations. Two bound keys drive it: the toggle key flips flash
' and then builds or deletes the light, and the once key builds one without touching flash. The
' Tick handler runs the rest each frame. While flash is on, it rebuilds the light on a fresh Aim
' or Enter press. While flash is off, it deletes lights on Aim or Enter. It also deletes them on
' death and on empty ammo, and hides them in a vehicle or during the listed cellphone animations.
' No path keeps a reference to the light it made; each one asks the world for every light_2
' object, so any light_2 object the world reports is treated as this script's light.
Imports GTA
Imports System.Windows.Forms

''' <summary>
''' Inherits Script, which supplies the Tick event, BindKey and Wait used below. The only state kept
''' between calls is flash and the two edge flags.
''' </summary>
Public Class LasersightPlayer
    Inherits Script

    ''' <summary>
    ''' True while the toggle key has the light on. Only ToggleLaserSight flips it; death, empty
    ''' ammo and the once key leave it unchanged.
    ''' </summary>
    Dim flash As Boolean = False
    ' Whether Aim and Enter (without Cover) were held at the last tick, so a rebuild comes once a press.
    Dim aimHeld As Boolean = False
    Dim enterHeld As Boolean = False

    ''' <summary>
    ''' Both handlers are registered once, here. The keys are read only at construction, so a
    ''' setting changed later is not picked up by this instance.
    ''' </summary>
    Public Sub New()
        ' Toggle key: the LaserSight value in the SETTINGS section, or Y when no value is found.
        BindKey(Settings.GetValueKey("LaserSight", "SETTINGS", Keys.Y), AddressOf ToggleLaserSight)
        BindKey(Settings.GetValueKey("LaserSight Once", "SETTINGS", Keys.I), AddressOf LaserSightOnce)
    End Sub

    ''' <summary>
    ''' Toggle handler. Turning on deletes every light_2 object and builds a light only for the eleven
    ''' weapons listed; any other weapon gets none, but flash still becomes True. Turning off deletes
    ''' every light_2 object.
    ''' </summary>
    Private Sub ToggleLaserSight()
        ' Flip first, then branch on the new value. A press while off takes the build branch, and
        ' a press while on takes the delete branch.
        flash = Not flash
        If flash Then
            ' Clears any light_2 already present, including one left by the once key, so that
            ' repeated toggles do not stack a second light on the hand.
            For Each Light As GTA.Object In World.GetAllObjects("light_2")
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Delete()
                End If
            Next
            ' The weapon and the ped are read before any Wait, so the branch taken and the ped
            ' attached to are fixed for the whole call.
            Dim CurrentWeapon As Weapon = Player.Character.Weapons.Current
            Dim PlayerPed As Ped = Player.Character
            ' The weapon checks are separate Ifs rather than ElseIf, but CurrentWeapon holds one value,
            ' so at most one of them matches.
            If CurrentWeapon = Weapon.Handgun_Glock Then
                ' Every branch follows one pattern: create the light at the ped's position, hide
                ' it, attach it to the right hand with that weapon's values, wait 100 ms, then
                ' show it.
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                ' If the first object is not reported as existing, the Else makes exactly one more
                ' attempt with the same values. If that attempt also fails, no light is built, but
                ' flash stays True.
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    ' The first Vector3 is the position offset from the right-hand bone and the
                    ' second is the rotation. These Glock values, (-0.22, -0.012, 0) and (0, 0.07,
                    ' 0), must match the Glock entry in FitLaserSight.
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.22, -0.012, 0), New Vector3(0, 0.07, 0))
                    ' Visible stays False through the attach and this wait, so the light only
                    ' appears once it is attached. The handler returns only after the wait ends.
                    Wait(100)
                    Light.Visible = True
                Else
                    ' Retry path: Light is reassigned rather than redeclared, and the inner check
                    ' guards the second object in the same way as the first.
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.22, -0.012, 0), New Vector3(0, 0.07, 0))
                        Wait(100)
                        Light.Visible = True
                    End If
                End If
            End If
            ' Desert Eagle differs from the Glock only in its offset, (-0.2, -0.021, 0). The
            ' rotation (0, 0.07, 0) is the same.
            If CurrentWeapon = Weapon.Handgun_DesertEagle Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.2, -0.021, 0), New Vector3(0, 0.07, 0))
                    Wait(100)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.2, -0.021, 0), New Vector3(0, 0.07, 0))
                        Wait(100)
                        Light.Visible = True
                    End If
                End If
            End If
            ' The MP5 rotation has only a Z part, -0.03, and its offset (0.028, 0, -0.005) stays
            ' within a few hundredths of the hand on every axis.
            If CurrentWeapon = Weapon.SMG_MP5 Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.028, 0, -0.005), New Vector3(0, 0, -0.03))
                    Wait(100)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.028, 0, -0.005), New Vector3(0, 0, -0.03))
                        Wait(100)
                        Light.Visible = True
                    End If
                End If
            End If
            ' The Uzi has the largest rotation values in the table, (0, -0.09, 0.18), and the only
            ' negative Y rotation.
            If CurrentWeapon = Weapon.SMG_Uzi Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.25, -0.1, 0), New Vector3(0, -0.09, 0.18))
                    Wait(100)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.25, -0.1, 0), New Vector3(0, -0.09, 0.18))
                        Wait(100)
                        Light.Visible = True
                    End If
                End If
            End If
            ' Its X offset, 0.29, is the largest in the table, and it shares the -0.015 Z rotation
            ' with the basic shotgun.
            If CurrentWeapon = Weapon.Shotgun_Baretta Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.29, 0, -0.04), New Vector3(0, 0.065, -0.015))
                    Wait(100)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.29, 0, -0.04), New Vector3(0, 0.065, -0.015))
                        Wait(100)
                        Light.Visible = True
                    End If
                End If
            End If
            ' The basic shotgun uses a smaller X offset than the entry above, 0.1 against 0.29,
            ' and a Y rotation of 0.09 against 0.065.
            If CurrentWeapon = Weapon.Shotgun_Basic Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.1, 0, -0.05), New Vector3(0, 0.09, -0.015))
                    Wait(100)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.1, 0, -0.05), New Vector3(0, 0.09, -0.015))
                        Wait(100)
                        Light.Visible = True
                    End If
                End If
            End If
            ' The M4 and AK47 share the rotation (0, 0.1, -0.04). The M4 offset matches the MP5 on
            ' X and Z (0.028 and -0.005) and adds 0.02 on Y.
            If CurrentWeapon = Weapon.Rifle_M4 Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.028, 0.02, -0.005), New Vector3(0, 0.1, -0.04))
                    Wait(100)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.028, 0.02, -0.005), New Vector3(0, 0.1, -0.04))
                        Wait(100)
                        Light.Visible = True
                    End If
                End If
            End If
            ' The AK47 differs from the M4 only in its offset: X is 0.1 instead of 0.028, and Y is
            ' 0 instead of 0.02.
            If CurrentWeapon = Weapon.Rifle_AK47 Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.1, 0, -0.005), New Vector3(0, 0.1, -0.04))
                    Wait(100)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.1, 0, -0.005), New Vector3(0, 0.1, -0.04))
                        Wait(100)
                        Light.Visible = True
                    End If
                End If
            End If
            ' The two sniper entries and the rocket entry use a zero rotation, so only the offset
            ' places the light.
            If CurrentWeapon = Weapon.SniperRifle_M40A1 Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.03, -0.025, 0.05), New Vector3(0, 0, 0))
                    Wait(100)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.03, -0.025, 0.05), New Vector3(0, 0, 0))
                        Wait(100)
                        Light.Visible = True
                    End If
                End If
            End If
            ' The basic sniper sits 0.13 further along negative X than the M40A1 (-0.16 against
            ' -0.03) and 0.02 further along Z (0.07 against 0.05).
            If CurrentWeapon = Weapon.SniperRifle_Basic Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.16, -0.025, 0.07), New Vector3(0, 0, 0))
                    Wait(100)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.16, -0.025, 0.07), New Vector3(0, 0, 0))
                        Wait(100)
                        Light.Visible = True
                    End If
                End If
            End If
            ' This is the last entry. For a weapon outside the table, only the deletion loop at
            ' the top of this branch has any effect in this call.
            If CurrentWeapon = Weapon.Heavy_RocketLauncher Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.07, 0, 0.05), New Vector3(0, 0, 0))
                    Wait(100)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.07, 0, 0.05), New Vector3(0, 0, 0))
                        Wait(100)
                        Light.Visible = True
                    End If
                End If
            End If
        Else
            ' The off path checks only Exists before deleting. It removes every light_2, whether
            ' the toggle or the once key built it.
            For Each Light As GTA.Object In World.GetAllObjects("light_2")
                If Exists(Light) Then
                    Light.Delete()
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs every tick in a fixed order, and later blocks can undo earlier ones in the same tick.
    ''' For example, a light rebuilt on Aim is deleted again further down if the current weapon's
    ''' ammo is 0 or below, and one shown by the vehicle check is hidden again by the phone check.
    ''' </summary>
    Private Sub LasersightPlayer_Tick(sender As Object, e As EventArgs) Handles Me.Tick
        If flash Then
            ' With the light on, pressing Aim or Enter while Cover is not held deletes
            ' every light once a press. It then rebuilds one for whatever weapon is current at that
            ' moment.
            If Game.isGameKeyPressed(GameKey.Aim) AndAlso Not Game.isGameKeyPressed(GameKey.Cover) AndAlso Not aimHeld Then
                ' Deleting before the rebuild means each press leaves one light rather than adding
                ' one per press.
                For Each Light As GTA.Object In World.GetAllObjects("light_2")
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Delete()
                    End If
                Next
                ' FitLaserSight waits 1000 ms before showing the light, so this tick only finishes
                ' after that wait. If Aim and Enter become pressed on the same tick, both rebuilds
                ' run; the second deletes the first one's light, so one remains.
                FitLaserSight()
            End If
            ' Same edge rule as Aim, using enterHeld to fire once per Enter press.
            If Game.isGameKeyPressed(GameKey.Enter) AndAlso Not Game.isGameKeyPressed(GameKey.Cover) AndAlso Not enterHeld Then
                For Each Light As GTA.Object In World.GetAllObjects("light_2")
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Delete()
                    End If
                Next
                FitLaserSight()
            End If
        End If
        ' With flash off there is no edge check, so Aim or Enter without Cover deletes lights on
        ' every tick they are held. A light from the once key therefore lasts only until the next
        ' such press.
        If Not flash Then
            If Game.isGameKeyPressed(GameKey.Aim) AndAlso Not Game.isGameKeyPressed(GameKey.Cover) Then
                For Each Light As GTA.Object In World.GetAllObjects("light_2")
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Delete()
                    End If
                Next
            End If
            If Game.isGameKeyPressed(GameKey.Enter) AndAlso Not Game.isGameKeyPressed(GameKey.Cover) Then
                For Each Light As GTA.Object In World.GetAllObjects("light_2")
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Delete()
                    End If
                Next
            End If
        End If
        ' The flags are updated after both checks, so each tick compares against the previous
        ' tick. For example, Aim down on tick 1 with aimHeld False rebuilds, and aimHeld becomes
        ' True. Tick 2, with Aim still down, skips. After release aimHeld is False again, and the
        ' next press rebuilds. Holding Cover also sets the flag False, so releasing Cover while
        ' still aiming counts as a new press.
        aimHeld = Game.isGameKeyPressed(GameKey.Aim) AndAlso Not Game.isGameKeyPressed(GameKey.Cover)
        enterHeld = Game.isGameKeyPressed(GameKey.Enter) AndAlso Not Game.isGameKeyPressed(GameKey.Cover)
        ' Death deletes the lights but leaves flash True. The light comes back only on a later Aim
        ' or Enter press or through one of the keys.
        If Player.Character.isDead Then
            For Each Light As GTA.Object In World.GetAllObjects("light_2")
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Delete()
                End If
            Next
        End If
        ' The two vehicle checks are complementary, so each tick first hides or shows every light
        ' by vehicle state alone. The alive block below then decides visibility again.
        If Player.Character.isInVehicle() Then
            For Each Light As GTA.Object In World.GetAllObjects("light_2")
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                End If
            Next
        End If
        If Not Player.Character.isInVehicle() Then
            For Each Light As GTA.Object In World.GetAllObjects("light_2")
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = True
                End If
            Next
        End If
        ' Ammo of zero or below deletes every light on each tick it holds, and flash is left
        ' unchanged. When ammo returns, the light comes back only on the next Aim or Enter press
        ' while flash is on, or through one of the keys.
        If Player.Character.Weapons.Current.Ammo <= 0 Then
            For Each Light As GTA.Object In World.GetAllObjects("light_2")
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Delete()
                End If
            Next
        End If
        ' For a living player, this block sets visibility last in each tick, so its result is the
        ' one that stands.
        If Player.Character.isAlive Then
            For Each Light As GTA.Object In World.GetAllObjects("light_2")
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    ' These are nested single-line Ifs, so Visible = True and Continue For run
                    ' only when none of the five cellphone animations is playing and the player is
                    ' not in a vehicle. If any one of those checks is True, control drops past End
                    ' If to the hiding line.
                    If Native.[Function].Call(Of Boolean)("IS_CHAR_PLAYING_ANIM", Player.Character, "cellphone", "cell_text_to_ear") = False Then If Native.[Function].Call(Of Boolean)("IS_CHAR_PLAYING_ANIM", Player.Character, "cellphone", "cellphone_talk") = False Then If Native.[Function].Call(Of Boolean)("IS_CHAR_PLAYING_ANIM", Player.Character, "cellphone", "cellphone_text") = False Then If Native.[Function].Call(Of Boolean)("IS_CHAR_PLAYING_ANIM", Player.Character, "cellphone", "cellphone_out") = False Then If Native.[Function].Call(Of Boolean)("IS_CHAR_PLAYING_ANIM", Player.Character, "cellphone", "cellphone_in") = False Then If Player.Character.isInVehicle() = False Then Light.Visible = True : Continue For
                End If
                ' Reached during a phone animation or in a vehicle. The light is hidden rather
                ' than deleted, and it shows again on the first tick after the condition ends.
                Light.Visible = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Once key. It clears all lights and builds one for the current weapon without touching flash.
    ''' With flash False, that light stays until a tick clears it on death, on empty ammo, or on Aim
    ''' or Enter.
    ''' </summary>
    Private Sub LaserSightOnce()
        ' Same clearing as the toggle, so pressing the once key again replaces the light rather
        ' than adding another.
        For Each Light As GTA.Object In World.GetAllObjects("light_2")
            If Exists(Light) AndAlso Light IsNot Nothing Then
                Light.Delete()
            End If
        Next
        ' Because flash is not touched, with flash True this acts as a manual rebuild, and the
        ' next fresh Aim or Enter press rebuilds again.
        FitLaserSight()
    End Sub

    ''' <summary>
    ''' Builds one light for the current weapon and is used by the once key and by the tick rebuild.
    ''' Its offsets are a separate copy of the table in ToggleLaserSight, so a change to one table
    ''' does not reach the other; both must be edited together to keep placement the same.
    ''' </summary>
    Private Sub FitLaserSight()
        ' CurrentWeapon and PlayerPed are read once, before the wait, so a weapon switch during the wait
        ' does not change which offsets are used.
        Dim CurrentWeapon As Weapon = Player.Character.Weapons.Current
        Dim PlayerPed As Ped = Player.Character
        ' Unlike ToggleLaserSight, this checks the player ped before creating anything; with no
        ' ped, no light is made.
        If Exists(PlayerPed) AndAlso PlayerPed IsNot Nothing Then
            ' Same eleven-weapon table and the same create, hide, attach, wait, show pattern as
            ' the toggle, with one retry in each Else. Both callers delete first, so a weapon
            ' outside the table leaves the player with no light.
            If CurrentWeapon = Weapon.Handgun_Glock Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.22, -0.012, 0), New Vector3(0, 0.07, 0))
                    ' This wait is 1000 ms, ten times the toggle's 100 ms. A light built here
                    ' stays hidden for a second after attaching, and the calling tick or key
                    ' handler continues only after that.
                    Wait(1000)
                    Light.Visible = True
                Else
                    ' The retry is made once, and only when the first object is not reported as
                    ' existing.
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.22, -0.012, 0), New Vector3(0, 0.07, 0))
                        Wait(1000)
                        Light.Visible = True
                    End If
                End If
            End If
            ' The offset and rotation here and in each entry below repeat the numbers of the
            ' matching entry in ToggleLaserSight.
            If CurrentWeapon = Weapon.Handgun_DesertEagle Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.2, -0.021, 0), New Vector3(0, 0.07, 0))
                    Wait(1000)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.2, -0.021, 0), New Vector3(0, 0.07, 0))
                        Wait(1000)
                        Light.Visible = True
                    End If
                End If
            End If
            If CurrentWeapon = Weapon.SMG_MP5 Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.028, 0, -0.005), New Vector3(0, 0, -0.03))
                    Wait(1000)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.028, 0, -0.005), New Vector3(0, 0, -0.03))
                        Wait(1000)
                        Light.Visible = True
                    End If
                End If
            End If
            ' Uzi: offset (-0.25, -0.1, 0) and rotation (0, -0.09, 0.18), the same as the toggle's
            ' Uzi entry.
            If CurrentWeapon = Weapon.SMG_Uzi Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.25, -0.1, 0), New Vector3(0, -0.09, 0.18))
                    Wait(1000)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.25, -0.1, 0), New Vector3(0, -0.09, 0.18))
                        Wait(1000)
                        Light.Visible = True
                    End If
                End If
            End If
            If CurrentWeapon = Weapon.Shotgun_Baretta Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.29, 0, -0.04), New Vector3(0, 0.065, -0.015))
                    Wait(1000)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.29, 0, -0.04), New Vector3(0, 0.065, -0.015))
                        Wait(1000)
                        Light.Visible = True
                    End If
                End If
            End If
            If CurrentWeapon = Weapon.Shotgun_Basic Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.1, 0, -0.05), New Vector3(0, 0.09, -0.015))
                    Wait(1000)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.1, 0, -0.05), New Vector3(0, 0.09, -0.015))
                        Wait(1000)
                        Light.Visible = True
                    End If
                End If
            End If
            ' M4 values (0.028, 0.02, -0.005) and (0, 0.1, -0.04), kept equal to the toggle table.
            If CurrentWeapon = Weapon.Rifle_M4 Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.028, 0.02, -0.005), New Vector3(0, 0.1, -0.04))
                    Wait(1000)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.028, 0.02, -0.005), New Vector3(0, 0.1, -0.04))
                        Wait(1000)
                        Light.Visible = True
                    End If
                End If
            End If
            If CurrentWeapon = Weapon.Rifle_AK47 Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.1, 0, -0.005), New Vector3(0, 0.1, -0.04))
                    Wait(1000)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(0.1, 0, -0.005), New Vector3(0, 0.1, -0.04))
                        Wait(1000)
                        Light.Visible = True
                    End If
                End If
            End If
            ' Zero rotation here and in the two entries after it, as in the toggle table.
            If CurrentWeapon = Weapon.SniperRifle_M40A1 Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.03, -0.025, 0.05), New Vector3(0, 0, 0))
                    Wait(1000)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.03, -0.025, 0.05), New Vector3(0, 0, 0))
                        Wait(1000)
                        Light.Visible = True
                    End If
                End If
            End If
            If CurrentWeapon = Weapon.SniperRifle_Basic Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.16, -0.025, 0.07), New Vector3(0, 0, 0))
                    Wait(1000)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.16, -0.025, 0.07), New Vector3(0, 0, 0))
                        Wait(1000)
                        Light.Visible = True
                    End If
                End If
            End If
            ' This is the last entry. When no weapon matches, the method returns without any wait,
            ' so the caller continues at once.
            If CurrentWeapon = Weapon.Heavy_RocketLauncher Then
                Dim Light As GTA.Object = World.CreateObject("light_2", PlayerPed.Position)
                If Exists(Light) AndAlso Light IsNot Nothing Then
                    Light.Visible = False
                    Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.07, 0, 0.05), New Vector3(0, 0, 0))
                    Wait(1000)
                    Light.Visible = True
                Else
                    Light = World.CreateObject("light_2", PlayerPed.Position)
                    If Exists(Light) AndAlso Light IsNot Nothing Then
                        Light.Visible = False
                        Light.AttachToPed(PlayerPed, Bone.RightHand, New Vector3(-0.07, 0, 0.05), New Vector3(0, 0, 0))
                        Wait(1000)
                        Light.Visible = True
                    End If
                End If
            End If
        End If
    End Sub
    End Class

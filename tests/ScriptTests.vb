Imports System.IO
Imports System.Windows.Forms
Imports GTA
Imports Xunit

' The stand-in's world is shared by all tests.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Loads both scripts as the hook does and plays them only through the stand-in game's key presses and
''' ticks. Each theory runs once for the flashlight (light_1, U, O) and once for the laser sight (light_2, Y, I).
''' </summary>
Public Class ScriptTests
    ''' <summary>
    ''' The local player's character, read after the constructor swaps in a new Player, so Arm and
    ''' the assertions act on the same ped the scripts reach through Game.LocalPlayer.
    ''' </summary>
    Private ReadOnly Ped As Ped

    Public Sub New()
        Game.Scripts.Clear()
        Game.HeldKeys.Clear()
        World.Objects.Clear()
        Game.LocalPlayer = New Player()
        Ped = Game.LocalPlayer.Character
        Arm(Weapon.Rifle_M4)
        ' Constructing the scripts is enough to load them, because the Script constructor adds
        ' each one to Game.Scripts.
        Dim flashlight As New FlashlightPlayer(), laser As New LasersightPlayer()
    End Sub

    ''' <summary>
    ''' Replaces the held weapon outright. Ammo defaults to 30, so the weapon counts as loaded
    ''' unless a test passes 0.
    ''' </summary>
    Private Sub Arm(weapon As Weapon, Optional ammo As Integer = 30)
        Ped.Weapons.Current = New HeldWeapon With {.Type = weapon, .Ammo = ammo}
    End Sub

    <Theory>
    <InlineData("light_1", Keys.U, 0.028F, -0.015F, -0.005F)>
    <InlineData("light_2", Keys.Y, -0.16F, -0.025F, 0.07F)>
    Public Sub ToggleFitsTheLightOfTheHeldWeaponThenDeletesIt(model As String, toggle As Keys, x As Single, y As Single, z As Single)
        ' Switches away from the M4 set in the constructor, so the offsets checked below are the
        ' sniper rifle's.
        Arm(Weapon.SniperRifle_Basic)
        Game.PressKey(toggle)
        Dim light As [Object] = World.Objects.Single()
        Assert.Equal(model, light.Model)
        Assert.True(light.Visible)
        Assert.Same(Ped, light.AttachedTo)
        Assert.Equal(Bone.RightHand, light.AttachedBone)
        Assert.Equal(New Vector3(x, y, z), light.Offset)
        Assert.Equal(New Vector3(0, 0, 0), light.Rotation)

        ' A second press of the same key is expected to delete the object, not hide it.
        Game.PressKey(toggle)
        Assert.Empty(World.Objects)
    End Sub

    <Theory>
    <InlineData("light_1", Keys.O)>
    <InlineData("light_2", Keys.I)>
    Public Sub OnceKeyFitsOneLightAndLeavesTheToggleOffSoAimDeletesIt(model As String, once As Keys)
        ' Two presses of the once key still leave exactly one object, so this key neither toggles
        ' nor stacks lights.
        Game.PressKey(once)
        Game.PressKey(once)
        Assert.Equal(model, World.Objects.Single().Model)

        ' With the toggle still off, the first tick spent aiming is expected to delete the light
        ' that the once key fitted.
        Game.HeldKeys.Add(GameKey.Aim)
        Game.RunTick()
        Assert.Empty(World.Objects)
    End Sub

    <Theory>
    <InlineData(Keys.U)>
    <InlineData(Keys.Y)>
    Public Sub EnterRefitsForTheNewWeaponUnlessCoverIsHeld(toggle As Keys)
        Game.PressKey(toggle)
        Arm(Weapon.Rifle_AK47)
        ' The weapon change alone does nothing until a tick sees Enter held. The offset checked is
        ' the AK47's.
        Game.HeldKeys.Add(GameKey.Enter)
        Game.RunTick()
        Dim light As [Object] = World.Objects.Single()
        Assert.Equal(New Vector3(0.1, 0, -0.005), light.Offset)
        ' Enter is still held but the weapon is unchanged, so the same object must survive.
        Game.RunTick()
        Assert.Same(light, World.Objects.Single())

        Arm(Weapon.Rifle_M4)
        ' With Cover held as well, going back to the M4 must not refit the light.
        Game.HeldKeys.Add(GameKey.Cover)
        Game.RunTick()
        Assert.Same(light, World.Objects.Single())
    End Sub

    <Theory>
    <InlineData(Keys.U)>
    <InlineData(Keys.Y)>
    Public Sub HoldingAimKeepsTheLightInsteadOfRefittingItEveryTick(toggle As Keys)
        Game.PressKey(toggle)
        Dim light As [Object] = World.Objects.Single()
        Game.HeldKeys.Add(GameKey.Aim)
        ' The first aiming tick must replace the object. Later ticks with aim still held must keep
        ' that new one.
        Game.RunTick()
        Assert.NotSame(light, World.Objects.Single())
        light = World.Objects.Single()
        Game.RunTick()
        Assert.Same(light, World.Objects.Single())
    End Sub

    <Theory>
    <InlineData(Keys.U)>
    <InlineData(Keys.Y)>
    Public Sub LightIsHiddenInAVehicleOrDuringAPhoneAnimation(toggle As Keys)
        Game.PressKey(toggle)
        Dim light As [Object] = World.Objects.Single()
        ' The same object is checked throughout, so hiding must neither delete nor replace it.
        Ped.isInVehicle = True
        Game.RunTick()
        Assert.False(light.Visible)

        Ped.isInVehicle = False
        Game.RunTick()
        Assert.True(light.Visible)

        ' The stub's IS_CHAR_PLAYING_ANIM compares these two fields, so setting them makes the ped
        ' appear to play this animation.
        Ped.AnimationSet = "cellphone"
        Ped.AnimationName = "cellphone_in"
        Game.RunTick()
        Assert.False(light.Visible)
    End Sub

    <Theory>
    <InlineData(Keys.U, Keys.O)>
    <InlineData(Keys.Y, Keys.I)>
    Public Sub DeathOrAnEmptyWeaponDeletesTheLight(toggle As Keys, once As Keys)
        Game.PressKey(toggle)
        Ped.isDead = True
        Game.RunTick()
        Assert.Empty(World.Objects)

        Ped.isDead = False
        ' Fits a light while the M4 still has ammo. Re-arming with 0 ammo must make the next tick
        ' delete it.
        Game.PressKey(once)
        Arm(Weapon.Rifle_M4, 0)
        Game.RunTick()
        Assert.Empty(World.Objects)
    End Sub

    <Theory>
    <InlineData(Keys.U, Keys.O)>
    <InlineData(Keys.Y, Keys.I)>
    Public Sub AWeaponWithNoBranchGetsNoLight(toggle As Keys, once As Keys)
        Arm(Weapon.Unarmed)
        Game.PressKey(toggle)
        Game.PressKey(once)
        Assert.Empty(World.Objects)
    End Sub

    <Fact>
    Public Sub HotkeysSetInTheSettingsFileReplaceTheDefaults()
        ' The stub's SettingsFile reads the .ini beside the scripts' assembly. The file is deleted
        ' in Finally, after both scripts have read it while being constructed.
        Dim settings As String = Path.ChangeExtension(GetType(FlashlightPlayer).Assembly.Location, ".ini")
        File.WriteAllLines(settings, {"[SETTINGS]", "Flashlight=F5", "Flashlight Once=F6", "LaserSight=F7", "LaserSight Once=F8"})
        Try
            Game.Scripts.Clear()
            Dim flashlight As New FlashlightPlayer(), laser As New LasersightPlayer()
        Finally
            File.Delete(settings)
        End Try
        For Each key As Keys In {Keys.U, Keys.O, Keys.Y, Keys.I}
            Game.PressKey(key)
        Next
        Assert.Empty(World.Objects)

        For Each binding In {(Keys.F5, "light_1"), (Keys.F6, "light_1"), (Keys.F7, "light_2"), (Keys.F8, "light_2")}
            ' Cleared before each press, so Single sees only the light that this key fitted.
            World.Objects.Clear()
            Game.PressKey(binding.Item1)
            Assert.Equal(binding.Item2, World.Objects.Single().Model)
        Next
    End Sub
End Class

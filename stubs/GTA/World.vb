' Stand-in for the game's world: the objects in it, the player's ped and what it holds.
Imports System.Globalization

Public NotInheritable Class World
    Public Shared ReadOnly Objects As New List(Of [Object])

    Public Shared Function CreateObject(model As String, position As Vector3) As [Object]
        Dim obj As New [Object] With {.Model = model, .Position = position}
        Objects.Add(obj)
        Return obj
    End Function

    Public Shared Function GetAllObjects(model As String) As [Object]()
        Return Objects.Where(Function(obj) obj.Model = model).ToArray()
    End Function
End Class

Public Class [Object]
    Public Property Model As String
    Public Property Position As Vector3
    Public Property Visible As Boolean = True
    Public Property AttachedTo As Ped
    Public Property AttachedBone As Bone
    Public Property Offset As Vector3
    Public Property Rotation As Vector3

    Public Sub Delete()
        World.Objects.Remove(Me)
    End Sub

    ''' <summary>
    ''' This stub only records the ped, bone, offset and rotation and leaves Position unchanged,
    ''' whereas the game's attach makes the object follow the bone.
    ''' </summary>
    Public Sub AttachToPed(ped As Ped, bone As Bone, offset As Vector3, rotation As Vector3)
        AttachedTo = ped
        AttachedBone = bone
        Me.Offset = offset
        Me.Rotation = rotation
    End Sub
End Class

Public Class Player
    Public Property Character As New Ped
End Class

Public Class Ped
    Public Property Position As Vector3
    Public ReadOnly Property Weapons As New WeaponCollection
    Public Property isDead As Boolean
    Public Property isInVehicle As Boolean
    Public Property AnimationSet As String
    Public Property AnimationName As String

    Public ReadOnly Property isAlive As Boolean
        Get
            Return Not isDead
        End Get
    End Property
End Class

Public Class WeaponCollection
    Public Property Current As New HeldWeapon
End Class

Public Class HeldWeapon
    Public Property Type As Weapon = Weapon.Unarmed
    Public Property Ammo As Integer

    Public Shared Widening Operator CType(held As HeldWeapon) As Weapon
        Return held.Type
    End Operator
End Class

Public Enum Weapon
    Unarmed
    Handgun_Glock
    Handgun_DesertEagle
    SMG_Uzi
    SMG_MP5
    Shotgun_Basic
    Shotgun_Baretta
    Rifle_AK47
    Rifle_M4
    SniperRifle_Basic
    SniperRifle_M40A1
    Heavy_RocketLauncher
End Enum

Public Enum Bone
    RightHand
End Enum

Public Structure Vector3
    Public X, Y, Z As Single

    Public Sub New(x As Single, y As Single, z As Single)
        Me.X = x
        Me.Y = y
        Me.Z = z
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format(CultureInfo.InvariantCulture, "({0}, {1}, {2})", X, Y, Z)
    End Function
End Structure

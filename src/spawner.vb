' Adds an in-game menu that lists vehicles read from a config file and spawns the chosen one
' beside the player. The constructor builds the menu from the [name] and [model] entries, hooks
' the tick and key handlers, and loads the toggle key and the spawn-in-car option from an INI file
' into saved settings. Each tick refreshes the player, ped and position fields and lets the menu
' pool process input. The toggle key shows or hides the menu, and selecting an item creates the
' vehicle at the last recorded position.
Imports GTA
Imports GTA.Native
Imports System.Windows.Forms
Imports PDMCarShopGUI

Public Class spawner
    Inherits Script


    Private player As Player
    Private playerPed As Ped
    Private playerVeh As Vehicle
    Private xyz As Math.Vector3
    Private csMenu As UIMenu
    Private list As String = Application.StartupPath & "\scripts\AddOnCarSpawner.cfg"
    Private parameters As String() = {"[name]", "[model]"}

    Public Sub New()

        player = Game.Player
        playerPed = player.Character
        xyz = playerPed.Position

        AddHandler Tick, AddressOf OnTick
        AddHandler KeyDown, AddressOf OnKeyDown

        _menuPool = New MenuPool()
        Try
            csMenu = New UIMenu("Car Spawner", "~b~ADD-ON VEHICLES")
            _menuPool.Add(csMenu)
            Dim reader As New BTEFormatReader(list, parameters)

            Dim menuItem As UIMenuItem
            For i As Integer = 0 To reader.Count - 1

                ' Each config row becomes one item whose text is its name and whose Model holds
                ' the model string later passed to World.CreateVehicle; a row missing a key gets
                ' an empty string from Line.
                menuItem = New UIMenuItem(reader(i).Parameter("name"))
                With menuItem
                    .Model = reader(i).Parameter("model")
                    .Description = "Spawn " & reader(i).Parameter("name")
                End With
                csMenu.AddItem(menuItem)

            Next

            csMenu.RefreshIndex()
        Catch ex As Exception
            ' Any failure while reading the config or building items is reported as a
            ' notification, and items added before the failure stay in the menu.
            UI.Notify(ex.Message & " Error #1", True)
        End Try
        AddHandler csMenu.OnItemSelect, AddressOf ItemSelectHandler

        ' These settings lines run outside the try block, so a missing or unparsable INI value
        ' throws out of the constructor; Enum.Parse expects the name of a Keys member.
        My.Settings.keyModEnable = [Enum].Parse(GetType(Keys), ReadIniValue(".\Scripts\AddOnCarSpawner.ini", "OPTIONS", "ModEnableKey"))
        My.Settings.spawnInCar = CBool(ReadIniValue(".\Scripts\AddOnCarSpawner.ini", "OPTIONS", "SpawnInCar"))
        My.Settings.Save()
    End Sub

    Public Sub ItemSelectHandler(sender As UIMenu, selectedItem As UIMenuItem, index As Integer)
        ' Spawn the car when user clicks on one of the cool cars from the main menu items list.

        Try
            If playerVeh = Nothing Then
                ' Spawns the vehicle 5 units off in both X and Y from the position captured on the
                ' last tick, facing the ped's heading; for example, a ped at (100, 200, 30) gets a
                ' vehicle at (105, 205, 30).
                playerVeh = World.CreateVehicle(selectedItem.Model, New Math.Vector3(xyz.X + 5, xyz.Y + 5, xyz.Z), playerPed.Heading)
            Else
                playerVeh.Delete()
                playerVeh = World.CreateVehicle(selectedItem.Model, New Math.Vector3(xyz.X + 5, xyz.Y + 5, xyz.Z), playerPed.Heading)
            End If
            If My.Settings.spawnInCar Then [Function].Call(Hash.TASK_WARP_PED_INTO_VEHICLE, playerPed, playerVeh, -1)
            playerVeh.Rotation = playerPed.Rotation
            ' Releasing the vehicle to the game and clearing the field means the next selection
            ' starts with no reference, so a vehicle spawned earlier stays in the world instead of
            ' being deleted.
            playerVeh.MarkAsNoLongerNeeded()
            playerVeh = Nothing
            ' Toggling here hides the menu after a spawn, since it had to be open for the
            ' selection.
            csMenu.Visible = Not csMenu.Visible
        Catch ex As Exception
            UI.Notify(ex.Message, True)
        End Try

    End Sub

    Private _menuPool As MenuPool
    Public Sub OnTick(o As Object, e As EventArgs)

        player = Game.Player
        playerPed = player.Character
        ' The fields are refreshed on every tick so that the spawn position and the ped passed to
        ' the warp call follow the player's current character.
        xyz = playerPed.Position
        _menuPool.ProcessMenus()

    End Sub

    Public Sub OnKeyDown(o As Object, e As KeyEventArgs)
        ' Main control

        If e.KeyCode = My.Settings.keyModEnable Then
            ' The same key both opens and closes the menu.
            csMenu.Visible = Not csMenu.Visible
        End If

    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
        End If
    End Sub

End Class

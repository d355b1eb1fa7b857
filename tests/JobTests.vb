' The script's jobs, through the example host run as its own process in a game folder of its own.
Public Class JobTests

    ''' <summary>
    ''' The shipped cfg is read from "scripts" and the INI from "Scripts"; each test's game folder
    ''' recreates both spellings.
    ''' </summary>
    Private Shared ReadOnly Here As String = AppDomain.CurrentDomain.BaseDirectory
    Private Shared ReadOnly ShippedCfg As String = File.ReadAllText(Path.Combine(Here, "scripts", "AddOnCarSpawner.cfg"))
    Private Shared ReadOnly ShippedIni As String = File.ReadAllText(Path.Combine(Here, "Scripts", "AddOnCarSpawner.ini"))

    ' Runs the host with this cfg (Nothing: no cfg) and INI, one frame a line of input; returns what it printed.
    Private Shared Function Play(cfg As String, ini As String, input As String) As String
        ' Each run gets its own random temp folder, so runs never share the cfg, the INI or the
        ' copied binaries.
        Dim game As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(game, "scripts"))
        Directory.CreateDirectory(Path.Combine(game, "Scripts"))
        For Each name As String In {"Example.exe", "AddOnCarSpawner.dll", "Stubs.dll"}
            File.Copy(Path.Combine(Here, name), Path.Combine(game, name))
        Next
        If cfg IsNot Nothing Then File.WriteAllText(Path.Combine(game, "scripts", "AddOnCarSpawner.cfg"), cfg)
        File.WriteAllText(Path.Combine(game, "Scripts", "AddOnCarSpawner.ini"), ini)
        Dim start As New ProcessStartInfo("mono", "Example.exe") With {
            .WorkingDirectory = game, .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        ' MONO_IOMAP=all has Mono match paths without regard to case.
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Using host As Process = Process.Start(start)
            ' Closing standard input makes the host's ReadLine return Nothing, which ends its
            ' frame loop; the output is read to the end before waiting, so a full pipe cannot
            ' stall the host.
            host.StandardInput.Write(input)
            host.StandardInput.Close()
            Dim output As String = host.StandardOutput.ReadToEnd()
            host.WaitForExit()
            ' The folder is deleted before the exit code is checked, so a failing run still cleans
            ' up.
            Directory.Delete(game, True)
            Assert.Equal(0, host.ExitCode)
            Return output
        End Using
    End Function

    <Fact>
    Public Sub KeyOpensAndClosesTheMenuOfTheCfgCars()
        ' The first F8 draws the menu with Adder selected; the second F8 is expected to close it,
        ' so nothing more is drawn.
        Assert.Equal("== Car Spawner ==" & vbLf & "~b~ADD-ON VEHICLES" & vbLf & "> Adder" & vbLf & "  Zentorno" & vbLf &
                     "  T20" & vbLf & "Spawn Adder" & vbLf, Play(ShippedCfg, ShippedIni, "F8" & vbLf & "F8" & vbLf))
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub SpawnsTheChosenCarBesideTheMovedPlayer(spawnInCar As Boolean)
        ' The Boolean concatenates as "True" or "False".
        Dim ini As String = "[Options]" & vbLf & "ModEnableKey=F5" & vbLf & "SpawnInCar=" & spawnInCar & vbLf
        ' Traced: the player moves to (100, 200, 30) facing 90, F5 opens the menu, Down selects
        ' Zentorno, and Enter spawns it; the expected position (105, 205, 30) is the player's
        ' offset by 5 on X and Y.
        Dim output As String = Play(ShippedCfg, ini, "move 100 200 30 90" & vbLf & "F5" & vbLf & "Down" & vbLf & "Enter" & vbLf)
        Assert.EndsWith("Spawn Zentorno" & vbLf & "Vehicle zentorno created at (105, 205, 30), heading 90" & vbLf &
                        If(spawnInCar, "Native TASK_WARP_PED_INTO_VEHICLE(GTA.Ped, GTA.Vehicle, -1)" & vbLf, "") &
                        "Rotation set to (0, 0, 90)" & vbLf & "Vehicle released" & vbLf, output)
    End Sub

    <Fact>
    Public Sub EmptyModelIsNotifiedAndTheMenuStaysOpen()
        ' The stub's CreateVehicle returns Nothing for an empty model, so a notification is
        ' expected and no vehicle is released.
        Dim output As String = Play("[name]Broken[model]" & vbLf, ShippedIni, "F8" & vbLf & "Enter" & vbLf)
        Assert.Matches("Notify: .+\n== Car Spawner ==\n~b~ADD-ON VEHICLES\n> Broken\nSpawn Broken\n$", output)
        Assert.DoesNotContain("released", output)
    End Sub

    <Fact>
    Public Sub MissingCfgIsReportedAndTheScriptRunsOn()
        ' With no cfg written, a notification naming the cfg and "Error #1" is expected, then an
        ' empty menu.
        Assert.Matches("^Notify: .*AddOnCarSpawner\.cfg.* Error #1\n== Car Spawner ==\n~b~ADD-ON VEHICLES\n$",
                       Play(Nothing, ShippedIni, "F8" & vbLf))
    End Sub

End Class

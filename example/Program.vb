' Plays the game's script host: creates the script, then one frame a line of standard input.
' "move X Y Z HEADING" puts the player there; any other line is a key (a Keys name such as F8),
' raised as KeyDown and held during that frame. Each frame then raises Tick.
Module Program

    Sub Main()
        Dim script As New AddOnCarSpawner.spawner()
        Dim line As String = Console.ReadLine()
        Do Until line Is Nothing
            Dim words As String() = line.Split(" "c)
            Game.HeldKey = Keys.None
            If words(0) = "move" Then
                Game.Player.Character.Position = New Vector3(CSng(words(1)), CSng(words(2)), CSng(words(3)))
                Game.Player.Character.Heading = CSng(words(4))
            Else
                Game.HeldKey = [Enum].Parse(GetType(Keys), line)
                script.RaiseKeyDown(New KeyEventArgs(Game.HeldKey))
            End If
            script.RaiseTick()
            line = Console.ReadLine()
        Loop
    End Sub

End Module

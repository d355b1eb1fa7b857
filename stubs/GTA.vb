' Stand-in for the game's .NET script host (namespaces GTA, GTA.Math, GTA.Native): only the members
' that the script calls, each printing what the game is told, plus what a host needs to play its part.
' It is not the game and does no game work.

Namespace GTA

    Public MustInherit Class Script
        Public Event Tick As EventHandler
        Public Event KeyDown As KeyEventHandler

        ' The host's part: raise the events that the game raises.
        Public Sub RaiseTick()
            RaiseEvent Tick(Me, EventArgs.Empty)
        End Sub

        Public Sub RaiseKeyDown(e As KeyEventArgs)
            RaiseEvent KeyDown(Me, e)
        End Sub

        Protected Overridable Sub Dispose(disposing As Boolean)
        End Sub
    End Class

    Public Class Game
        Public Shared ReadOnly Property Player As New Player

        ' The key that the host holds during this frame.
        Public Shared Property HeldKey As Keys

        Public Shared Function IsKeyPressed(key As Keys) As Boolean
            Return key = HeldKey
        End Function
    End Class

    Public Class Player
        Public ReadOnly Property Character As New Ped
    End Class

    Public Class Entity
        Public Property Position As Math.Vector3
        Public Property Heading As Single

        ' The heading is the rotation about the Z axis.
        Public Property Rotation As Math.Vector3
            Get
                Return New Math.Vector3(0, 0, Heading)
            End Get
            Set(value As Math.Vector3)
                Heading = value.Z
                Console.WriteLine("Rotation set to " & value.ToString())
            End Set
        End Property

        Public Sub Delete()
            Console.WriteLine(Me.GetType().Name & " deleted")
        End Sub

        Public Sub MarkAsNoLongerNeeded()
            Console.WriteLine(Me.GetType().Name & " released")
        End Sub

        Public Shared Operator =(left As Entity, right As Entity) As Boolean
            Return ReferenceEquals(left, right)
        End Operator

        Public Shared Operator <>(left As Entity, right As Entity) As Boolean
            Return Not ReferenceEquals(left, right)
        End Operator
    End Class

    Public Class Ped
        Inherits Entity
    End Class

    Public Class Vehicle
        Inherits Entity
    End Class

    Public Class World
        ' The game makes no vehicle of a model that it cannot load.
        Public Shared Function CreateVehicle(model As String, position As Math.Vector3, heading As Single) As Vehicle
            If String.IsNullOrEmpty(model) Then Return Nothing
            Console.WriteLine("Vehicle " & model & " created at " & position.ToString() & ", heading " & heading)
            Return New Vehicle With {.Position = position, .Heading = heading}
        End Function
    End Class

    Public Class UI
        Public Shared Sub Notify(message As String, blinking As Boolean)
            Console.WriteLine("Notify: " & message)
        End Sub
    End Class

End Namespace

Namespace GTA.Math

    Public Structure Vector3
        Public X, Y, Z As Single

        Public Sub New(x As Single, y As Single, z As Single)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public Overrides Function ToString() As String
            Return "(" & X & ", " & Y & ", " & Z & ")"
        End Function
    End Structure

End Namespace

Namespace GTA.Native

    Public Enum Hash
        TASK_WARP_PED_INTO_VEHICLE
    End Enum

    Public Class [Function]
        Public Shared Sub [Call](hash As Hash, ParamArray arguments As Object())
            Console.WriteLine("Native " & hash.ToString() & "(" & String.Join(", ", arguments) & ")")
        End Sub
    End Class

End Namespace

' Stands in for the host CAD program's geometry library (DSCGEOMCOMLib): points, vectors, frames,
' planes and axes, with real arithmetic and only the members the rule calls.
Imports System.Globalization
Imports AstSTEELAUTOMATIONLib

Namespace DSCGEOMCOMLib

    Public Class Vector3d
        Public x, y, z As Double

        Public Sub Create(x As Double, y As Double, z As Double)
            Me.x = x : Me.y = y : Me.z = z
        End Sub

        Public Sub setFrom(v As Vector3d)
            Create(v.x, v.y, v.z)
        End Sub

        Public Sub Normalize()
            Dim Length As Double = Math.Sqrt(Dot(Me))
            If Length > 0 Then Multiply(1 / Length)
        End Sub

        Public Sub Multiply(Factor As Double)
            Create(x * Factor, y * Factor, z * Factor)
        End Sub

        Public Function CrossProduct(v As Vector3d) As Vector3d
            Return Make(y * v.z - z * v.y, z * v.x - x * v.z, x * v.y - y * v.x)
        End Function

        Public Function IsPerpendicularTo(v As Vector3d) As Boolean
            Return Math.Abs(Dot(v)) <= 0.000001 * Math.Sqrt(Dot(Me) * v.Dot(v))
        End Function

        Friend Function Dot(v As Vector3d) As Double
            Return x * v.x + y * v.y + z * v.z
        End Function

        Friend Shared Function Make(x As Double, y As Double, z As Double) As Vector3d
            Dim v As New Vector3d
            v.Create(x, y, z)
            Return v
        End Function

        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "({0:0.0}, {1:0.0}, {2:0.0})", x, y, z)
        End Function
    End Class

    Public Class Point3d
        Inherits Vector3d

        Public Sub Add(v As Vector3d)
            Create(x + v.x, y + v.y, z + v.z)
        End Sub

        Public Function Subtract(p As Point3d) As Vector3d
            Return Make(x - p.x, y - p.y, z - p.z)
        End Function

        Public Sub orthoProject(Onto As plane)
            Dim Offset As Vector3d = Onto.Normal
            Offset.Multiply(-Subtract(Onto.Point).Dot(Onto.Normal))
            Add(Offset)
        End Sub

        Friend Shared Function Copy(v As Vector3d) As Point3d
            Dim p As New Point3d
            p.Create(v.x, v.y, v.z)
            Return p
        End Function
    End Class

    ''' <summary>A frame: an origin and three axes. The properties hand out and take copies.</summary>
    Public Class CS3d
        Private m_Origin As New Point3d
        Private m_X As Vector3d = Vector3d.Make(1, 0, 0)
        Private m_Y As Vector3d = Vector3d.Make(0, 1, 0)
        Private m_Z As Vector3d = Vector3d.Make(0, 0, 1)

        Public Property Origin As Point3d
            Get
                Return Point3d.Copy(m_Origin)
            End Get
            Set(value As Point3d)
                m_Origin = Point3d.Copy(value)
            End Set
        End Property

        Public Property XAxis As Vector3d
            Get
                Return Vector3d.Make(m_X.x, m_X.y, m_X.z)
            End Get
            Set(value As Vector3d)
                m_X = Vector3d.Make(value.x, value.y, value.z)
            End Set
        End Property

        Public Property YAxis As Vector3d
            Get
                Return Vector3d.Make(m_Y.x, m_Y.y, m_Y.z)
            End Get
            Set(value As Vector3d)
                m_Y = Vector3d.Make(value.x, value.y, value.z)
            End Set
        End Property

        Public Property ZAxis As Vector3d
            Get
                Return Vector3d.Make(m_Z.x, m_Z.y, m_Z.z)
            End Get
            Set(value As Vector3d)
                m_Z = Vector3d.Make(value.x, value.y, value.z)
            End Set
        End Property

        Public Sub setFrom(cs As CS3d)
            Origin = cs.Origin : XAxis = cs.XAxis : YAxis = cs.YAxis : ZAxis = cs.ZAxis
        End Sub

        ''' <summary>A frame of its own with this one's origin and axes, for a created record to keep.</summary>
        Friend Function Copy() As CS3d
            Dim Kept As New CS3d
            Kept.setFrom(Me)
            Return Kept
        End Function

        ' Each turn is right-handed about the frame's own axis through its origin.
        Public Sub RotateCSAroundX(Angle As Double)
            Turn(m_Y, m_Z, Angle)
        End Sub

        Public Sub RotateCSAroundY(Angle As Double)
            Turn(m_Z, m_X, Angle)
        End Sub

        Public Sub RotateCSAroundZ(Angle As Double)
            Turn(m_X, m_Y, Angle)
        End Sub

        Private Shared Sub Turn(ByRef a As Vector3d, ByRef b As Vector3d, Angle As Double)
            Dim c As Double = Math.Cos(Angle), s As Double = Math.Sin(Angle)
            Dim NewA As Vector3d = Vector3d.Make(a.x * c + b.x * s, a.y * c + b.y * s, a.z * c + b.z * s)
            b = Vector3d.Make(b.x * c - a.x * s, b.y * c - a.y * s, b.z * c - a.z * s)
            a = NewA
        End Sub

        ''' <summary>Moves the origin by v, whose parts are measured along this frame's axes.</summary>
        Public Sub TranslateCS(v As Vector3d)
            m_Origin = ToWorld(v.x, v.y, v.z)
        End Sub

        Friend Function ToWorld(a As Double, b As Double, c As Double) As Point3d
            Return Point3d.Copy(Vector3d.Make(m_Origin.x + a * m_X.x + b * m_Y.x + c * m_Z.x,
                                              m_Origin.y + a * m_X.y + b * m_Y.y + c * m_Z.y,
                                              m_Origin.z + a * m_X.z + b * m_Y.z + c * m_Z.z))
        End Function

        Public Overrides Function ToString() As String
            Return "origin " & m_Origin.ToString() & " x " & m_X.ToString() & " z " & m_Z.ToString()
        End Function
    End Class

    Public Class plane
        Friend Point As New Point3d
        Friend Normal As New Vector3d

        Public Sub CreateFromPointAndNormal(p As Point3d, n As Vector3d)
            Point = Point3d.Copy(p)
            Normal.setFrom(n)
            Normal.Normalize()
        End Sub

        Public Function PointIsOnPlaneTol(p As Point3d, Tolerance As Double) As Boolean
            Return Math.Abs(p.Subtract(Point).Dot(Normal)) <= Tolerance
        End Function

        Public Overrides Function ToString() As String
            Return "through " & Point.ToString() & " normal " & Normal.ToString()
        End Function
    End Class

    Public Class planeClass
        Inherits plane
    End Class

    ''' <summary>An infinite line through a point along a direction.</summary>
    Public Class Axis
        Private ReadOnly Direction As New Vector3d
        Private ReadOnly Through As Point3d

        Public Sub New(Direction As Vector3d, Through As Point3d)
            Me.Direction.setFrom(Direction)
            Me.Through = Point3d.Copy(Through)
        End Sub

        ''' <summary>
        ''' Where the line, coming from its point, enters the box of the beam's section over its
        ''' length: of the two faces it crosses, the one nearer the point. Hit is left as it was when
        ''' the line misses the box.
        ''' </summary>
        Public Function IntersectWithBeam(Beam As StraightBeam, ByRef Hit As Point3d, Index As Integer, Extend1 As Boolean, Extend2 As Boolean) As Boolean
            Dim cs As CS3d = Beam.getSysCSEnd
            Dim Local As Vector3d = Through.Subtract(cs.Origin)
            Dim Axes() As Vector3d = {cs.XAxis, cs.YAxis, cs.ZAxis}
            Dim Profile As ProfType = Beam.getProfType
            Dim Low() As Double = {0, -Profile.Width / 2, -Profile.Depth / 2}
            Dim High() As Double = {Beam.Length, Profile.Width / 2, Profile.Depth / 2}
            Dim Enter As Double = Double.NegativeInfinity, Leave As Double = Double.PositiveInfinity
            For i As Integer = 0 To 2
                Dim Start As Double = Local.Dot(Axes(i)), Pace As Double = Direction.Dot(Axes(i))
                If Math.Abs(Pace) < 0.000000001 Then
                    If Start < Low(i) - 0.000001 OrElse Start > High(i) + 0.000001 Then Return False
                Else
                    Dim t1 As Double = (Low(i) - Start) / Pace, t2 As Double = (High(i) - Start) / Pace
                    Enter = Math.Max(Enter, Math.Min(t1, t2))
                    Leave = Math.Min(Leave, Math.Max(t1, t2))
                End If
            Next
            If Enter > Leave Then Return False
            Dim t As Double = If(Math.Abs(Enter) <= Math.Abs(Leave), Enter, Leave)
            Hit = Point3d.Copy(Vector3d.Make(Through.x + t * Direction.x, Through.y + t * Direction.y, Through.z + t * Direction.z))
            Return True
        End Function
    End Class

End Namespace

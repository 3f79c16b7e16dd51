' Stands in for the host CAD program's automation library (AstSTEELAUTOMATIONLib): the model
' objects the rule reads and creates. Created objects are plain records of what they were made
' from; ToString tells them.
Imports DSCGEOMCOMLib

Namespace AstSTEELAUTOMATIONLib

    Public Enum eClassType
        stStraightBeam = 1
        eClsTypeStraightBeam = 1
        eClsTypePlate = 2
        eClsTypeBolt = 3
        eClsTypeWeld = 4
    End Enum

    Public Enum eBeamEnd
        eBeamEnd_0 = 0
        eBeamEnd_1 = 1
        eBeamEnd_2 = 2
        eBeamEnd_minus = -1
    End Enum

    Public Enum eProfCommonData
        eProfCommonData_Depth = 1
        eDataHeight = 1
        eDataWidth = 2
    End Enum

    Public Enum eProfRefAxis
        eProfRefAxis_Web = 6
    End Enum

    Public Enum eAttributeCodes
        eWithFinishingLine = 1
        eWithFix3d = 2
        eWithFunctionalArea = 3
    End Enum

    Public Enum eWeldType
        eC_TApp = 1
    End Enum

    Public Enum eWeldSeam
        eUpperWeld = 1
        eLowerWeld = 2
    End Enum

    Public Class AstObjectsArr
        Inherits List(Of Object)
    End Class

    ''' <summary>The user's picks, handed out in order by GeneralHelpers.SelectSingleObject.</summary>
    Public Class AstUI
        Public ReadOnly Picks As New Queue(Of Object)
    End Class

    Public Class RulePage
        Public Page As Control
        Public Title As Integer
    End Class

    Public Class RulePageArray
        Inherits List(Of RulePage)
    End Class

    Public Class PropertySheetData
    End Class

    Public Class Role
        Public ReadOnly Name As String
        Public ReadOnly ClassType As eClassType
        Private ReadOnly Values As New Dictionary(Of eAttributeCodes, Integer)

        Public Sub New(Name As String, ClassType As eClassType)
            Me.Name = Name
            Me.ClassType = ClassType
        End Sub

        Public Property Attribute(Code As eAttributeCodes) As Integer
            Get
                Return If(Values.ContainsKey(Code), Values(Code), 0)
            End Get
            Set(value As Integer)
                Values(Code) = value
            End Set
        End Property
    End Class

    ''' <summary>What every created part carries: its role and its describing texts.</summary>
    Public MustInherit Class ModelObject
        Public Role As Role
        Public Material, Coating, Denotation, ItemNumber, Note, MainPartPrefix As String

        Friend Overridable Function Label() As String
            Return Me.GetType().Name & " " & If(Role Is Nothing, "", Role.Name)
        End Function

        Protected Function Head() As String
            Return Me.GetType().Name & " role '" & If(Role Is Nothing, "", Role.Name) & "'"
        End Function

        Protected Shared Function Labels(Objects As AstObjectsArr) As String
            Dim Names As New List(Of String)
            If Objects IsNot Nothing Then
                For Each Item As ModelObject In Objects
                    Names.Add(If(Item Is Nothing, "(none)", Item.Label()))
                Next
            End If
            Return String.Join(" + ", Names)
        End Function
    End Class

    Public Class ProfType
        Public ReadOnly ClassName, SectionName As String
        Public ReadOnly Depth, Width, Thickness As Double

        Public Sub New(ClassName As String, SectionName As String, Optional Depth As Double = 0, Optional Width As Double = 0, Optional Thickness As Double = 0)
            Me.ClassName = ClassName : Me.SectionName = SectionName
            Me.Depth = Depth : Me.Width = Width : Me.Thickness = Thickness
        End Sub

        Public Function getSectionName() As String
            Return SectionName
        End Function

        Public Function getGeometricalData(Data As eProfCommonData) As Double
            Return If(Data = eProfCommonData.eDataWidth, Width, Depth)
        End Function
    End Class

    ''' <summary>A beam along its system line from end 1 to end 2, the points at the section centre.</summary>
    Public Class StraightBeam
        Inherits ModelObject
        Private ReadOnly Profile As ProfType
        Public ReadOnly End1, End2 As Point3d
        Public ReadOnly Frame As CS3d
        Public CrossSectionMirrored As Boolean
        Public BeamOffsetX As Double
        Public RefAxis As eProfRefAxis

        Public Sub New(Profile As ProfType, End1 As Point3d, End2 As Point3d, Optional Frame As CS3d = Nothing)
            Me.Profile = Profile
            Me.End1 = Point3d.Copy(End1)
            Me.End2 = Point3d.Copy(End2)
            Me.Frame = Frame
        End Sub

        Public Function getProfType() As ProfType
            Return Profile
        End Function

        Friend ReadOnly Property Length As Double
            Get
                Dim Along As Vector3d = End2.Subtract(End1)
                Return Math.Sqrt(Along.Dot(Along))
            End Get
        End Property

        ''' <summary>
        ''' The frame at end 2: X along the beam back to end 1; Z the section's height direction
        ''' (world Z made square to the beam); Y = Z x X, normal to the web. The rule's end setout,
        ''' pack and main bolts all take X to point away from a connected end 2, and Y to the face
        ''' its cleat sits on.
        ''' </summary>
        Public Function getSysCSEnd() As CS3d
            Dim cs As New CS3d
            Dim X As Vector3d = End1.Subtract(End2)
            X.Normalize()
            Dim Up As Vector3d = If(Math.Abs(X.z) > 0.999, Vector3d.Make(1, 0, 0), Vector3d.Make(0, 0, 1))
            Dim Along As Double = Up.Dot(X)
            Dim Z As Vector3d = Vector3d.Make(Up.x - Along * X.x, Up.y - Along * X.y, Up.z - Along * X.z)
            Z.Normalize()
            cs.Origin = End2
            cs.XAxis = X
            cs.ZAxis = Z
            cs.YAxis = Z.CrossProduct(X)
            Return cs
        End Function

        ''' <summary>
        ''' At the end nearer the other beam's line: Z out of that end toward the other beam, Y the
        ''' section's height direction, X = Y x Z.
        ''' </summary>
        Public Function GetOuterCS(Other As StraightBeam, ByRef NearEnd As eBeamEnd) As CS3d
            Dim OtherCS As CS3d = Other.getSysCSEnd
            NearEnd = If(DistanceToLine(End2, OtherCS) < DistanceToLine(End1, OtherCS), eBeamEnd.eBeamEnd_2, eBeamEnd.eBeamEnd_1)
            Dim Sys As CS3d = getSysCSEnd()
            Dim Z As Vector3d = Sys.XAxis
            If NearEnd = eBeamEnd.eBeamEnd_2 Then Z.Multiply(-1)
            Dim cs As New CS3d
            cs.Origin = If(NearEnd = eBeamEnd.eBeamEnd_2, End2, End1)
            cs.YAxis = Sys.ZAxis
            cs.ZAxis = Z
            cs.XAxis = Sys.ZAxis.CrossProduct(Z)
            Return cs
        End Function

        Private Shared Function DistanceToLine(p As Point3d, Line As CS3d) As Double
            Dim Offset As Vector3d = p.Subtract(Line.Origin)
            Return Offset.CrossProduct(Line.XAxis).Dot(Offset.CrossProduct(Line.XAxis))
        End Function

        ''' <summary>The web axis: along the beam from end 2, at the foot of the web on its -Y face.</summary>
        Public Sub getRefAxisWCS(Axis As eProfRefAxis, ByRef Point As Point3d, ByRef Direction As Vector3d)
            Dim Sys As CS3d = getSysCSEnd()
            Point = Sys.ToWorld(0, -Profile.Thickness / 2, -Profile.Depth / 2)
            Direction = Sys.XAxis
        End Sub

        Public Function addBeamShortening(AtEnd As eBeamEnd, Cut As plane) As BeamShortening
            Return New BeamShortening With {.Beam = Me, .AtEnd = AtEnd, .Cut = Cut}
        End Function

        Public Function addBeamContour(AtEnd As eBeamEnd, Length As Double, Width As Double, At As CS3d) As BeamContour
            Return New BeamContour With {.Beam = Me, .AtEnd = AtEnd, .Length = Length, .Width = Width, .Frame = At.Copy()}
        End Function

        Public Sub SetBeamRefAxis(Axis As eProfRefAxis)
            RefAxis = Axis
        End Sub

        Friend Overrides Function Label() As String
            Return Profile.SectionName
        End Function

        Public Overrides Function ToString() As String
            Return Head() & " " & Profile.ClassName & " " & Profile.SectionName & " from " & End1.ToString() & " to " & End2.ToString()
        End Function
    End Class

    Public Class plate
        Inherits ModelObject
        Public Length, Width, Thickness As Double
        Public Frame As CS3d

        Public Overrides Function ToString() As String
            Return Head() & String.Format(" {0} x {1} x {2} at ", Length, Width, Thickness) & Frame.ToString()
        End Function
    End Class

    Public Class BoltHoleDefinition
        Public HoleTolerance As Double
    End Class

    ''' <summary>A bolt pattern; Positions are the bolts' centres, each bolt along the frame's Z.</summary>
    Public Class Bolt
        Inherits ModelObject
        Public Grade, BoltType, BoltSet As String
        Public Diameter, HoleTolerance As Double
        Public AssemblyLocation As Integer
        Public ReadOnly Positions As New List(Of Point3d)
        Public Joins As AstObjectsArr
        Public ReadOnly Holes As New Dictionary(Of Object, BoltHoleDefinition)

        Public Sub SetHoleTolerance(Tolerance As Double, Overall As Boolean)
            HoleTolerance = Tolerance
        End Sub

        Public Sub Connect(Objects As AstObjectsArr, Mode As Integer)
            Joins = Objects
        End Sub

        Public Sub ChangeHole(Part As Object, Hole As BoltHoleDefinition)
            Holes(Part) = Hole
        End Sub

        Public Overrides Function ToString() As String
            Return Head() & " " & BoltType & " " & Grade & " M" & Diameter & " at " & String.Join(" ", Positions) & " joins " & Labels(Joins)
        End Function
    End Class

    Public Class Weld
        Inherits ModelObject
        Public WeldType As eWeldType
        Public Thickness As Double
        Public Point As Point3d
        Public Frame As CS3d
        Public AssemblyLocation As Integer
        Public Joins As AstObjectsArr
        Public ReadOnly Seams As New List(Of String)
        Public Infos As String

        Public Sub Connect(Objects As AstObjectsArr, Mode As Integer)
            Joins = Objects
        End Sub

        Public Sub ChangeSeamType(Seam As eWeldSeam, SeamType As String, Surface As String, Preparation As String, SeamThickness As Double, FromUpper As Double)
            Seams.Add(String.Join("/", Seam, SeamType, Surface, Preparation, SeamThickness, FromUpper))
        End Sub

        Public Sub ChangeWeldInfos(SingleLength As Double, Continuous As Integer, Text As String)
            Infos = String.Join("/", SingleLength, Continuous, Text)
        End Sub

        Public Overrides Function ToString() As String
            Return Head() & " " & Thickness & " at " & Point.ToString() & " joins " & Labels(Joins)
        End Function
    End Class

    Public Class BeamShortening
        Inherits ModelObject
        Public Beam As StraightBeam
        Public AtEnd As eBeamEnd
        Public Cut As plane

        Public Overrides Function ToString() As String
            Return "BeamShortening of " & Beam.Label() & " end " & CInt(AtEnd) & " plane " & Cut.ToString()
        End Function
    End Class

    Public Class BeamContour
        Inherits ModelObject
        Public Beam As StraightBeam
        Public AtEnd As eBeamEnd
        Public Length, Width As Double
        Public Frame As CS3d

        Public Overrides Function ToString() As String
            Return "BeamContour of " & Beam.Label() & " end " & CInt(AtEnd) & String.Format(" {0} x {1} at ", Length, Width) & Frame.ToString()
        End Function
    End Class

End Namespace

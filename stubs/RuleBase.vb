' Stands in for the host CAD program's rule library (ASBaseLibrary): the rule base class, its
' joint, the helpers the rule calls, and the property-sheet host. Messages go to the console.
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Namespace ASBaseLibrary

    Public Enum ePersistency
        OncePerJoint = 1
        SessionPersistent = 2
    End Enum

    Public Enum eTemplateMatching
        Auto = 0
    End Enum

    Public Enum ASMessageBoxResults
        Yes = 6
        No = 7
    End Enum

    Public Class CancelRuleException
        Inherits Exception
    End Class

    ''' <summary>One joint setting. A SessionPersistent value is also kept for the next joints.</summary>
    Public Class JointProperty
        Private Shared ReadOnly Session As New Dictionary(Of String, Object)
        Public ReadOnly Name As String
        Public ReadOnly Persistency As ePersistency
        Private m_Value As Object

        Public Sub New(Name As String, Value As Object, Persistency As ePersistency)
            Me.Name = Name
            Me.Persistency = Persistency
            m_Value = If(Persistency = ePersistency.SessionPersistent AndAlso Session.ContainsKey(Name), Session(Name), Value)
        End Sub

        Public Property Value As Object
            Get
                Return m_Value
            End Get
            Set(value As Object)
                m_Value = value
                If Persistency = ePersistency.SessionPersistent Then Session(Name) = value
            End Set
        End Property
    End Class

    Public Class JointProperties
        Private ReadOnly Items As New Dictionary(Of String, JointProperty)

        Public Sub Add(Name As String, Value As Object, Persistency As ePersistency, Page As Integer, Tag As Object, Visible As Boolean, Editable As Boolean, Optional Matching As eTemplateMatching = eTemplateMatching.Auto)
            Items(Name) = New JointProperty(Name, Value, Persistency)
        End Sub

        Default Public ReadOnly Property Item(Name As String) As JointProperty
            Get
                Return Items(Name)
            End Get
        End Property

        Public Function Contains(Name As String) As Boolean
            Return Items.ContainsKey(Name)
        End Function
    End Class

    ''' <summary>
    ''' The pages the rule hands the host. An input whose Name is a joint property's shows that
    ''' value, and each edit of it is stored in that property at once.
    ''' </summary>
    Public Class Dialogs
        Private ReadOnly Properties As JointProperties
        Public MainTitle, FirstPageBitmap As Integer
        Public ReadOnly Pages As New RulePageArray

        Public Sub New(Properties As JointProperties)
            Me.Properties = Properties
        End Sub

        Public Sub Add(Page As Control, Title As Integer)
            Pages.Add(New RulePage With {.Page = Page, .Title = Title})
            For Each Input As Control In Page.Controls
                If Not Properties.Contains(Input.Name) Then Continue For
                Show(Input)
                If TypeOf Input Is CheckBox Then
                    AddHandler CType(Input, CheckBox).CheckedChanged, Sub(s, e) Properties(Input.Name).Value = CType(Input, CheckBox).Checked
                ElseIf TypeOf Input Is ComboBox Then
                    AddHandler CType(Input, ComboBox).SelectedIndexChanged, Sub(s, e) Properties(Input.Name).Value = Input.Text
                Else
                    AddHandler Input.TextChanged, Sub(s, e) Properties(Input.Name).Value = Input.Text
                End If
            Next
        End Sub

        Public Sub UpdateDisplays()
            For Each Page As RulePage In Pages
                For Each Input As Control In Page.Page.Controls
                    If Properties.Contains(Input.Name) Then Show(Input)
                Next
            Next
        End Sub

        Private Sub Show(Input As Control)
            Dim Value As Object = Properties(Input.Name).Value
            If TypeOf Input Is CheckBox Then
                CType(Input, CheckBox).Checked = CBool(Value)
            Else
                Input.Text = CStr(Value)
            End If
        End Sub
    End Class

    ''' <summary>The joint the rule works on: its picked members, its created objects, its factory.</summary>
    Public Class Joint
        Public Property InputObjects As AstObjectsArr
        Public Property CreatedObjects As AstObjectsArr
        Public SavedBy As ASRuleBase

        Public Function CreateObjectsArray() As AstObjectsArr
            Return New AstObjectsArr
        End Function

        Public Sub SaveData(Rule As ASRuleBase)
            SavedBy = Rule
        End Sub

        Public Sub DisplayStringMessage(Message As String, Modal As Boolean)
            Console.WriteLine(Message)
        End Sub

        Public Function CreateStraightBeam(ClassName As String, SectionName As String, BeamRole As Role, Point1 As Point3d, Point2 As Point3d, Frame As CS3d) As StraightBeam
            Return New StraightBeam(New ProfType(ClassName, SectionName), Point1, Point2, Frame.Copy()) With {.Role = BeamRole}
        End Function

        Public Function CreatePlateRectangular(PlateRole As Role, Length As Double, Width As Double, Thickness As Double, Frame As CS3d) As plate
            Return New plate With {.Role = PlateRole, .Length = Length, .Width = Width, .Thickness = Thickness, .Frame = Frame.Copy()}
        End Function

        ''' <summary>Columns x rows of bolts centred on the frame's origin, pitches along its X and Y.</summary>
        Public Function CreateBoltInfinitMid(BoltRole As Role, Grade As String, BoltType As String, PitchX As Double, PitchY As Double, Columns As Integer, Rows As Integer, Diameter As Double, Frame As CS3d) As Bolt
            Dim Result As New Bolt With {.Role = BoltRole, .Grade = Grade, .BoltType = BoltType, .Diameter = Diameter}
            For i As Integer = 0 To Columns - 1
                For j As Integer = 0 To Rows - 1
                    Result.Positions.Add(Frame.ToWorld((i - (Columns - 1) / 2) * PitchX, (j - (Rows - 1) / 2) * PitchY, 0))
                Next
            Next
            Return Result
        End Function

        Public Function CreateWeld(WeldRole As Role, WeldType As eWeldType, Thickness As Double, At As Point3d, Frame As CS3d) As Weld
            Return New Weld With {.Role = WeldRole, .WeldType = WeldType, .Thickness = Thickness, .Point = Point3d.Copy(At), .Frame = Frame.Copy()}
        End Function

        Public Function CreateBoltHoleParameter() As BoltHoleDefinition
            Return New BoltHoleDefinition
        End Function
    End Class

    ''' <summary>The base of a joint rule, as the host drives it; building one declares its settings.</summary>
    Public MustInherit Class ASRuleBase
        Public ReadOnly JointProperties As New JointProperties
        Public ReadOnly ThisJoint As New Joint
        Public ReadOnly Dialogs As Dialogs
        Public ApplicationPrompt As Integer

        Protected Sub New()
            Dialogs = New Dialogs(JointProperties)
            SupplyProperties()
        End Sub

        Protected Overridable Sub SupplyProperties()
        End Sub

        Public Overridable Sub Query(pAstUI As AstUI)
        End Sub

        Public Overridable Sub CreateObjects()
        End Sub

        Public Overridable Sub GetUserPages(pagesRet As RulePageArray, pPropSheetData As PropertySheetData)
            pagesRet.AddRange(Dialogs.Pages)
        End Sub

        Public MustOverride Function GetFeatureName(ByRef FeatureName As String) As Boolean

        Protected Sub CheckTemplateTable()
        End Sub
    End Class

    Public Module GeneralHelpers
        ''' <summary>Hands out the next pick; with none left the pick is taken as cancelled.</summary>
        Public Sub SelectSingleObject(UI As AstUI, ClassType As eClassType, ByRef Picked As Object, Prompt As Integer, Highlight As Boolean)
            If UI.Picks.Count = 0 Then Throw New Exception(DatabaseUtilities.GetGUIString(Prompt) & ": no object picked")
            Picked = UI.Picks.Dequeue()
        End Sub
    End Module

    Public Module GeometryHelpers
        ''' <summary>The section centre at end 2, or at end 1 for any other end.</summary>
        Public Function CrossSectionCentre(Beam As StraightBeam, AtEnd As eBeamEnd) As Point3d
            Return Point3d.Copy(If(AtEnd = eBeamEnd.eBeamEnd_2, Beam.End2, Beam.End1))
        End Function
    End Module

    Public Module ConstructionHelpers
        Public Function ConstructRole(Name As String, ClassType As eClassType, Standard As Boolean) As Role
            Return New Role(Name, ClassType)
        End Function
    End Module

    Public Module DatabaseUtilities
        ''' <summary>The host's string table is not here: the text is a marker carrying the id.</summary>
        Public Function GetGUIString(Id As Integer) As String
            Return "[" & Id & "]"
        End Function
    End Module

    Public Module ASMessageBox
        ''' <summary>Asks on the console: "y" is Yes; anything else, or no input, is No.</summary>
        Public Function Show(Text As String, Caption As String, Icon As MessageBoxIcon, YesText As String, NoText As String, OtherText As String) As ASMessageBoxResults
            Console.WriteLine(Caption & " " & Text & " (y/n)")
            Return If(Trim(Console.ReadLine()) = "y", ASMessageBoxResults.Yes, ASMessageBoxResults.No)
        End Function
    End Module

End Namespace

Imports System.Globalization
Imports System.IO

''' <summary>
''' Does the host's part for one joint: reads a model file, lets the rule select its members
''' (the beams are the picks, in file order), builds the connection and prints it. With --pages
''' it then shows the rule's property pages; OK builds and prints the connection again.
''' </summary>
Public Module Program

    Public Function Main(args As String()) As Integer
        Dim Rule As New TrimmerConnectionDouble
        Try
            Dim UI As AstUI = LoadModel(File.ReadAllLines(args(0)), Rule)
            Rule.Query(UI)
            Build(Rule)
            If args.Contains("--pages") AndAlso ShowPages(Rule) = DialogResult.OK Then Build(Rule)
            Return 0
        Catch ex As CancelRuleException
            Console.WriteLine("The rule was cancelled.")
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' "beam; section; depth; width; thickness; x y z; x y z; mirrored" lines become the picks, in
    ''' order; "Name=Value" lines set joint settings; lines starting with # are comments.
    ''' </summary>
    Public Function LoadModel(Lines As IEnumerable(Of String), Rule As ASRuleBase) As AstUI
        Dim UI As New AstUI
        For Each Line As String In Lines.Select(Function(Text) Text.Trim())
            If Line = "" OrElse Line.StartsWith("#") Then Continue For
            Dim Fields() As String = Line.Split(";"c).Select(Function(Text) Text.Trim()).ToArray()
            If Fields(0) = "beam" Then
                Dim Profile As New ProfType("", Fields(1), Number(Fields(2)), Number(Fields(3)), Number(Fields(4)))
                UI.Picks.Enqueue(New StraightBeam(Profile, Point(Fields(5)), Point(Fields(6))) With {.CrossSectionMirrored = CBool(Fields(7))})
            Else
                Dim Setting() As String = Line.Split("="c)
                Rule.JointProperties(Setting(0).Trim()).Value = Setting(1).Trim()
            End If
        Next
        Return UI
    End Function

    Private Function Number(Text As String) As Double
        Return Double.Parse(Text, CultureInfo.InvariantCulture)
    End Function

    Private Function Point(Text As String) As Point3d
        Dim Parts() As Double = Text.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(AddressOf Number).ToArray()
        Return New Point3d With {.x = Parts(0), .y = Parts(1), .z = Parts(2)}
    End Function

    Private Sub Build(Rule As TrimmerConnectionDouble)
        Rule.CreateObjects()
        Dim Feature As String = ""
        Rule.GetFeatureName(Feature)
        Console.WriteLine(Feature & ": " & Rule.ThisJoint.CreatedObjects.Count & " objects")
        For Each Created As Object In Rule.ThisJoint.CreatedObjects
            Console.WriteLine("  " & Created.ToString())
        Next
    End Sub

    ''' <summary>One window, a tab for each page the rule hands over, titled by its string id.</summary>
    Public Function ShowPages(Rule As ASRuleBase) As DialogResult
        Dim Pages As New RulePageArray
        Rule.GetUserPages(Pages, New PropertySheetData)
        Dim Tabs As New TabControl With {.Dock = DockStyle.Fill}
        For Each Page As RulePage In Pages
            Dim Tab As New TabPage(DatabaseUtilities.GetGUIString(Page.Title))
            Tab.Controls.Add(Page.Page)
            Tabs.TabPages.Add(Tab)
        Next
        Dim Sheet As New Form With {.Text = DatabaseUtilities.GetGUIString(Rule.Dialogs.MainTitle), .Width = 420, .Height = 440}
        Dim OK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
        Sheet.Controls.Add(Tabs)
        Sheet.Controls.Add(OK)
        Sheet.AcceptButton = OK
        Return Sheet.ShowDialog()
    End Function

End Module

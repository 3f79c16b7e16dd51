Imports System.IO

''' <summary>
''' Each test selects members and builds the connection as the example host does: beams are the
''' picks in order, settings lines set joint properties, console lines answer the pick-again box.
''' </summary>
Public Class RuleTests
    ''' <summary>
    ''' The main member runs along x from 0 to 6000; both secondaries cross it at x = 3000 and stop
    ''' 35 short of its line, Side1 from the negative y side and Side2 from the positive side.
    ''' </summary>
    Private Const Main As String = "beam; MET 20214; 202; 70; 1.4; 0 0 0; 6000 0 0; False"
    Private Const Side1 As String = "beam; MET 20214; 202; 70; 1.4; 3000 -3000 0; 3000 -35 0; False"
    Private Const Side2 As String = "beam; MET 20214; 202; 70; 1.4; 3000 35 0; 3000 3000 0; False"
    ''' <summary>
    ''' Default settings lines; Selected appends each test's own lines after these, so a test line
    ''' such as StandardCleat=False comes later than the default for the same key.
    ''' </summary>
    Private Shared ReadOnly Roles() As String = {"CleatModelRole=Cleat", "BoltModelRole=Bolt", "PackPlateModelRole=Pack",
        "NSPackPlateModelRole=PackPlate", "FormedEndModelRole=FormedEnd", "BoltType=Standard", "BoltGrade=8.8", "StandardCleat=True"}
    ''' <summary>
    ''' Collects everything the rule writes to the console, including both Selected calls in one
    ''' theory row, so a message from the cancelled query is still there for the later assertion.
    ''' </summary>
    Private Output As New StringWriter

    ''' <summary>
    ''' Answers feeds the console one line per pick-again prompt ("y" or "n"); the console
    ''' redirection is process-wide and stays in place after this returns.
    ''' </summary>
    Private Function Selected(Answers As String, ParamArray Lines() As String) As TrimmerConnectionDouble
        Dim Rule As New TrimmerConnectionDouble
        Dim UI As AstUI = Example.Program.LoadModel(Roles.Concat(Lines), Rule)
        Console.SetIn(New StringReader(Answers))
        Console.SetOut(Output)
        Rule.Query(UI)
        Return Rule
    End Function

    ''' <summary>
    ''' Turns each created object into its text form so tests can match positions and roles as
    ''' substrings.
    ''' </summary>
    Private Shared Function Built(Rule As TrimmerConnectionDouble) As String()
        Rule.CreateObjects()
        Return Rule.ThisJoint.CreatedObjects.Select(Function(Made) Made.ToString()).ToArray()
    End Function

    ''' <summary>
    ''' Passes no answers, so it suits only tests whose picks are all valid.
    ''' </summary>
    Private Function Build(ParamArray Lines() As String) As String()
        Return Built(Selected("", Lines))
    End Function

    ''' <summary>
    ''' Keeps entries containing Part exactly as written; coordinates must match their one-decimal
    ''' text, e.g. "3000.7".
    ''' </summary>
    Private Shared Function Only(Made() As String, Part As String) As String()
        Return Made.Where(Function(Text) Text.Contains(Part)).ToArray()
    End Function

    <Fact>
    Public Sub SupplyProperties_DeclaresSettings_SessionValuesCarryToTheNextJoint()
        ' A fresh instance shows StandardCleat as False, since the True default arrives only
        ' through LoadModel.
        Dim First As New TrimmerConnectionDouble
        Assert.Equal(False, First.JointProperties("StandardCleat").Value)
        First.JointProperties("BoltGrade").Value = "10.9"
        First.JointProperties("StandardCleat").Value = True
        ' Of the two values set on First, only BoltGrade is expected on a new instance;
        ' StandardCleat reads False again.
        Dim NextJoint As New TrimmerConnectionDouble
        Assert.Equal("10.9", NextJoint.BoltGrade)
        Assert.False(NextJoint.StandardCleat)
    End Sub

    <Fact>
    Public Sub Query_SelectsMainThenBothSecondaries()
        Dim Rule As TrimmerConnectionDouble = Selected("", Main, Side1, Side2)
        Dim Picked As AstObjectsArr = Rule.ThisJoint.InputObjects
        ' Each expected entry is the section name plus End2 x and y, so Side1 appears as "3000
        ' -35"; the order proves the main is taken first.
        Assert.Equal({"MET 20214 6000 0", "MET 20214 3000 -35", "MET 20214 3000 3000"},
                     Picked.Cast(Of StraightBeam).Select(Function(Beam) Beam.getProfType.getSectionName & " " & Beam.End2.x & " " & Beam.End2.y))
        Assert.Equal("MET 20214", Rule.JointProperties("MainMember").Value)
        Assert.Equal("MET 20214", Rule.JointProperties("SecondaryMember2").Value)
        ' MET sections count as neither hot-rolled nor WCP.
        Assert.False(Rule.HotRolledExist)
        Assert.False(Rule.WCPExist1 Or Rule.WCPExist2)
    End Sub

    <Theory>
    <InlineData("beam; MET 99999; 202; 70; 1.4; 3000 -3000 0; 3000 -35 0; False", 1, "[91014]")>
    <InlineData("beam; MET 20214; 202; 70; 1.4; 2000 -3000 0; 3000 -35 0; False", 1, "[91018]")>
    <InlineData("beam; MET 20214; 202; 70; 1.4; 3000 -3000 50; 3000 -35 50; False", 1, "[91019]")>
    <InlineData("beam; ULT 20216; 202; 70; 1.6; 3000 35 0; 3000 3000 0; False", 2, "[91031]")>
    <InlineData("beam; MET 20214; 202; 70; 1.4; 3000 -3000 0; 3000 -35 0; False", 2, "[91020]")>
    Public Sub Query_ABadPickShowsWhyAndAsks_NoCancels_YesTakesTheNextPick(Bad As String, Slot As Integer, Message As String)
        Dim Picks As New List(Of String) From {Main, Side1}
        Picks.Insert(Slot, Bad)
        ' Answering "n" to the prompt makes Query throw rather than return.
        Assert.Throws(Of CancelRuleException)(Sub() Selected("n", Picks.ToArray()))
        Assert.Contains(Message, Output.ToString())
        ' With "y", the bad pick is skipped and the following pick fills its slot; Side2 is
        ' appended so three valid members remain.
        Picks.Add(Side2)
        Dim Rule As TrimmerConnectionDouble = Selected("y", Picks.ToArray())
        Assert.Equal(3, Rule.ThisJoint.InputObjects.Count)
    End Sub

    <Fact>
    Public Sub CreateObjects_BuildsTheShippedModel_CleatsBoltsAndShortenings()
        Dim Rule As New TrimmerConnectionDouble
        ' The path climbs from the test output folder to the example model shared with the host.
        Dim UI As AstUI = Example.Program.LoadModel(File.ReadAllLines("../../../../example/model.txt"), Rule)
        Rule.Query(UI)
        Dim Made() As String = Built(Rule)
        ' Seven objects: two cleats, three bolt groups and two shortenings, each checked below.
        Assert.Equal(7, Made.Length)
        Assert.Equal(2, Only(Made, "Angle L 100x75x8 from (3000.7, ").Length)
        Assert.Single(Only(Made, "at (2999.3, -80.0, -55.0) (2999.3, -80.0, 55.0) joins MET 20214 + L 100x75x8"))
        Assert.Single(Only(Made, "at (2999.3, 80.0, -55.0) (2999.3, 80.0, 55.0) joins MET 20214 + L 100x75x8"))
        ' Only the main-member bolt group joins both cleats and the main; 3055.7 is the cleat face
        ' at 3000.7 plus 55.
        Assert.Single(Only(Made, "at (3055.7, 35.0, 55.0) (3055.7, 35.0, -55.0) joins L 100x75x8 + MET 20214 + L 100x75x8"))
        ' The two cut planes face opposite ways, one on Side1's end 2 and one on Side2's end 1.
        Assert.Single(Only(Made, "end 2 plane through (3000.7, -55.0, 85.0) normal (0.0, 1.0, 0.0)"))
        Assert.Single(Only(Made, "end 1 plane through (3000.7, 55.0, -85.0) normal (0.0, -1.0, 0.0)"))
        Dim Feature As String = ""
        Assert.True(Rule.GetFeatureName(Feature))
        Assert.Equal("HSConnections", Feature)
    End Sub

    <Theory>
    <InlineData("EnddistNonStd", "y = -40")>
    <InlineData("Clearance", "y = -45")>
    <InlineData("", "y = -35")>
    Public Sub CreateObjects_EndSetoutPlacesTheShortening(Setout As String, Expected As String)
        Dim Made() As String = Build(Main, Side1, Side2, "SecEndSetout=" & Setout, "EndDist=40", "Clearance=10")
        Dim Cut As String = Only(Made, "end 2 plane through")(0)
        ' Index 1 after splitting on commas is the y of the plane point; for "(3000.7, -45.0,
        ' 85.0)" this gives "-45". Clearance 10 moves the cut from -35 to -45, EndDist 40 sets it
        ' at -40, and an empty setout leaves it at the secondary's end.
        Assert.Equal(Expected, "y = " & Cut.Split(","c)(1).Trim().Replace(".0", ""))
    End Sub

    <Fact>
    Public Sub CreateObjects_AlternativeCleat_TakesClassSizeAndBackMarks()
        Dim Made() As String = Build(Main, Side1, Side2, "StandardCleat=False", "TrimmerCleatClass=Angle", "TrimmerCleatSize=L 80x60x6",
                                     "BackMarkSecondary=40", "BackMarkMain=50", "UseRCR=True")
        Assert.Equal(2, Only(Made, "Angle L 80x60x6 from").Length)
        ' Secondary bolts sit 40 back from the end at y = -35, giving -75 instead of the standard
        ' -80.
        Assert.Single(Only(Made, "at (2999.3, -75.0, -55.0) (2999.3, -75.0, 55.0) joins MET 20214 + L 80x60x6"))
        ' Main bolts sit 50 from the cleat face at 3000.7, giving 3050.7 instead of 3055.7.
        Assert.Single(Only(Made, "at (3050.7, 35.0, 55.0)"))
        ' UseRCR is on here, yet no welds are made with the alternative cleat.
        Assert.Empty(Only(Made, "Weld"))
    End Sub

    <Fact>
    Public Sub CreateObjects_SwapCleatSide_PutsCleatsAndMainBoltsOnTheOtherFace()
        Dim Made() As String = Build(Main, Side1, Side2, "SwapCleatSide=True", "UseCSKBoltSec=True")
        ' Swapped cleats start at 2999.3, the other face, and the main bolts move to 2999.3 - 55 =
        ' 2944.3.
        Assert.Equal(2, Only(Made, "Angle L 100x75x8 from (2999.3, ").Length)
        Assert.Single(Only(Made, "Standard 8.8 M12 at (2944.3, 35.0, 55.0)"))
        ' No pack appears even though countersunk secondary bolts are asked for.
        Assert.Empty(Only(Made, "Pack"))
    End Sub

    <Fact>
    Public Sub CreateObjects_WcpSecondary_GetsFormedEndWeldShorteningAndTwoContours()
        ' Only the first secondary is WCP; it gets a formed end instead of a cleat, so a single
        ' cleat remains, on the other secondary.
        Dim Made() As String = Build("beam; HIS 20218; 200; 70; 1.8; 0 0 0; 6000 0 0; False",
                                     "beam; HIS WCP; 200; 70; 1.8; 3000 -3000 0; 3000 -35 0; False",
                                     "beam; HIS 20218; 200; 70; 1.8; 3000 35 0; 3000 3000 0; False", "AutoFormDirection=AutoformIn")
        Assert.Single(Only(Made, "role 'FormedEnd' Formed FE 200x1.8 from (2999.1, -35.0, -85.0) to (2999.1, -35.0, 85.0)"))
        Assert.Single(Only(Made, "Weld role 'weld' 6 at (2999.1, -35.0, 85.0) joins HIS WCP + FE 200x1.8"))
        Assert.Single(Only(Made, "BeamShortening of HIS WCP end 2 plane through (2999.1, -35.0, -85.0)"))
        Assert.Equal(2, Only(Made, "BeamContour of HIS WCP end 2 6 x 25 at origin (2999.1, -41.0").Length)
        Assert.Single(Only(Made, "role 'Cleat' Angle L 100x75x8"))
        Assert.Single(Only(Made, "joins HIS 20218 + L 100x75x8"))
        Assert.Single(Only(Made, "joins FE 200x1.8 + HIS 20218 + L 100x75x8"))
    End Sub

    <Fact>
    Public Sub CreateObjects_CountersunkBolts_PackSectionBetweenWebAndCleat()
        Dim Made() As String = Build(Main, Side1, Side2, "UseCSKBoltSec=True", "UseCSKBoltSec2=True")
        Assert.Equal(2, Only(Made, "role 'Pack' Flat FL 100x6 from (3003.7, ").Length)
        ' Cleats move out by the 6 pack thickness, 3000.7 + 6 = 3006.7, and the main bolts follow
        ' to 3006.7 + 55 = 3061.7.
        Assert.Equal(2, Only(Made, "Angle L 100x75x8 from (3006.7, ").Length)
        Assert.Equal(2, Only(Made, "CSK 8.8 M12").Where(Function(Text) Text.EndsWith("joins MET 20214 + FL 100x6 + L 100x75x8")).Count())
        Assert.Single(Only(Made, "Standard 8.8 M12 at (3061.7, "))
    End Sub

    <Fact>
    Public Sub CreateObjects_CountersunkBolts_RectangularPlateWhenTheRowHasNoPack()
        ' Shallower MET 17214 secondaries raised to z = 15, with countersunk bolts only on the
        ' first; the HPlate lines size the rectangular plate.
        Dim Rule As TrimmerConnectionDouble = Selected("", Main, "beam; MET 17214; 172; 70; 1.4; 3000 -3000 15; 3000 -35 15; False",
                                     "beam; MET 17214; 172; 70; 1.4; 3000 35 15; 3000 3000 15; False", "UseCSKBoltSec=True",
                                     "HPlateThickness=4", "HPlateWidth=60", "HPlateEndDistance=30", "HPlateHoleDia=18")
        Dim Made() As String = Built(Rule)
        Assert.Single(Only(Made, "plate role 'PackPlate' 160 x 60 x 4 at origin (3004.7, -80.0, 15.0)"))
        Assert.Single(Only(Made, "joins MET 17214 + plate PackPlate + L 100x75x8"))
        ' The cleat moves out by the plate's 4 to 3004.7 and spans 160 centred on z = 15, from -65
        ' to 95.
        Assert.Single(Only(Made, "Angle L 100x75x8 from (3004.7, -35.0, -65.0) to (3004.7, -35.0, 95.0)"))
        ' The plate's hole is 18 for the row's M16 bolts: a tolerance of 2.
        Dim Countersunk As Bolt = Rule.ThisJoint.CreatedObjects.OfType(Of Bolt).Single(Function(Pattern) Pattern.BoltType = "CSK")
        Assert.Equal(2.0, Countersunk.Holes.Values.Single().HoleTolerance)
    End Sub

    <Fact>
    Public Sub CreateObjects_AutoformOut_LeavesTheRowsFlangeGaugeAsRead()
        Build(Main, Side1, Side2, "AutoFormDirection=AutoformOut")
        ' CleatMatch keeps the flange gauge read for the row in a shared field, still 55 after an
        ' AutoformOut build.
        Assert.Equal(55.0, CleatMatch.CltGuageLineFlang)
    End Sub

    <Fact>
    Public Sub CreateObjects_CountersunkBolts_UltSectionOnlyShiftsTheCleat()
        Dim Made() As String = Build("beam; ULT 20216; 200; 70; 1.6; 0 0 0; 6000 0 0; False",
                                     "beam; ULT 20216; 200; 70; 1.6; 3000 -3000 0; 3000 -35 0; False",
                                     "beam; ULT 20216; 200; 70; 1.6; 3000 35 0; 3000 3000 0; False", "UseCSKBoltSec=True")
        Assert.Empty(Only(Made, "Pack"))
        Assert.Single(Only(Made, "Angle L 100x75x8 from (3006.8, -35.0"))
        ' For ULT the countersunk bolts make no pack, yet the cleat still starts at 3006.8.
        Assert.Single(Only(Made, "CSK 8.8 M12 at (2999.2, -80.0, -55.0) (2999.2, -80.0, 55.0) joins ULT 20216 + L 100x75x8"))
    End Sub

    <Fact>
    Public Sub CreateObjects_Rcr_WeldsTabsInsteadOfSecondaryBolts()
        Dim Made() As String = Build(Main, Side1, Side2, "UseRCR=True")
        ' With RCR the cleats are welded to the secondaries at y = ±85 instead of bolted.
        Assert.Single(Only(Made, "Weld role 'Weld' 6 at (3000.7, -85.0, 0.0) joins MET 20214 + L 100x75x8"))
        Assert.Single(Only(Made, "Weld role 'Weld' 6 at (3000.7, 85.0, 0.0) joins MET 20214 + L 100x75x8"))
        ' The main-member group is then the only bolt object.
        Assert.Single(Only(Made, "Bolt role"))
    End Sub

    <Fact>
    Public Sub CreateObjects_SecondariesOfDifferentThickness_MovesTheThinnersCleatInLine()
        ' Side2 is the thicker MET 20216 and sits at x = 3000.1.
        Dim Made() As String = Build(Main, Side1, "beam; MET 20216; 202; 70; 1.6; 3000.1 35 0; 3000.1 3000 0; False")
        ' Both cleats start at 3000.9, and the main bolts follow to 3055.9.
        Assert.Equal(2, Only(Made, "Angle L 100x75x8 from (3000.9, ").Length)
        Assert.Single(Only(Made, "Standard 8.8 M12 at (3055.9, 35.0, 55.0)"))
    End Sub

    <Fact>
    Public Sub CreateObjects_HotRolledMain_TakesItsLongRowAndSkipsTheFlushCheck()
        ' Secondaries raised to z = 20 and stopping 73 from the UB's line.
        Dim Rule As TrimmerConnectionDouble = Selected("", "beam; UB 254x146x31; 251; 146; 6; 0 0 0; 6000 0 0; False",
                                                       "beam; MET 20214; 202; 70; 1.4; 3000 -3000 20; 3000 -73 20; False",
                                                       "beam; MET 20214; 202; 70; 1.4; 3000 73 20; 3000 3000 20; False")
        Assert.True(Rule.HotRolledExist)
        Dim Made() As String = Built(Rule)
        ' The cleat spans 170 centred on z = 20, from -65 to 105.
        Assert.Single(Only(Made, "Angle L 100x75x8 from (3000.7, -73.0, -65.0) to (3000.7, -73.0, 105.0)"))
        Assert.Single(Only(Made, "joins L 100x75x8 + UB 254x146x31 + L 100x75x8"))
    End Sub

    <Fact>
    Public Sub CreateObjects_NoCleatRow_ShowsAMessageAndCancels()
        ' Both secondaries end on the main's line at y = 0; the test expects no cleat row to be
        ' found.
        Dim Rule As TrimmerConnectionDouble = Selected("", Main, "beam; MET 20214; 202; 70; 1.4; 3000 -3000 0; 3000 0 0; False",
                                                       "beam; MET 20214; 202; 70; 1.4; 3000 0 0; 3000 3000 0; False")
        Dim Shown As Integer = 0
        ' CreateObjects shows a modal box; this timer ticks inside that box's message loop, closes
        ' every open form and counts them, so the call can return.
        Dim Closer As New Timer With {.Interval = 200}
        AddHandler Closer.Tick, Sub()
                                    For Each Box As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        Shown += 1
                                        Box.Close()
                                    Next
                                End Sub
        Closer.Start()
        Assert.Throws(Of CancelRuleException)(Sub() Rule.CreateObjects())
        Closer.Stop()
        Assert.Equal(1, Shown)
        ' Cancelling leaves CreatedObjects unset, not an empty list.
        Assert.Null(Rule.ThisJoint.CreatedObjects)
    End Sub

    <Fact>
    Public Sub GetUserPages_HandsOverSixPages_AnEditIsWhatTheNextBuildUses()
        Dim Rule As TrimmerConnectionDouble = Selected("", Main, Side1, Side2, "SecEndSetout=Enddiststd")
        Dim Pages As New RulePageArray
        Rule.GetUserPages(Pages, New PropertySheetData)
        Assert.Equal({91028, 91029, 91032, 91024, 91057, 91058}, Pages.Select(Function(Page) Page.Title))
        ' Labels are dropped, and every other control is looked up by Name across all pages; a
        ' repeated name would make ToDictionary throw.
        Dim Inputs As Dictionary(Of String, Control) = Pages.SelectMany(Function(Page) Page.Page.Controls.Cast(Of Control)).
            Where(Function(Input) Not TypeOf Input Is Label).ToDictionary(Function(Input) Input.Name)
        Assert.Equal("Enddiststd", Inputs("SecEndSetout").Text)
        ' Edits go straight into the controls, with no apply step, and the next build reads them.
        CType(Inputs("SecEndSetout"), ComboBox).SelectedItem = "Clearance"
        Inputs("Clearance").Text = "10"
        CType(Inputs("UseCSKBoltSec2"), CheckBox).Checked = True
        Dim Made() As String = Built(Rule)
        Assert.Single(Only(Made, "end 2 plane through (3000.0, -45.0"))
        ' Ticking UseCSKBoltSec2 adds a pack on the second secondary, at y = 80.
        Assert.Single(Only(Made, "role 'Pack' Flat FL 100x6 from (3003.7, 80.0"))
        CType(Inputs("SwapCleatSide"), CheckBox).Checked = True
        Assert.Empty(Only(Built(Rule), "Pack"))
        ' Ticking SwapCleatSide removes every pack and clears the UseCSKBoltSec2 box.
        Assert.False(CType(Inputs("UseCSKBoltSec2"), CheckBox).Checked)
    End Sub
End Class

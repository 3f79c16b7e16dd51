' Builds a double trimmer connection, in which two secondary members meet one main member from
' opposite sides. CreateObjects reads the three joint inputs and sets the shared flags that
' Validations reads. It runs Validations on each secondary and validation2 on the pair, and
' cancels the rule with a message on any failure. It then looks up each secondary's thickness in a
' cold-rolled profile table to set the Move flags and MoveDist, and calls CreatingObj once per
' secondary with its own cleat role. GetUserPages registers the rule's property pages.
Imports ASBaseLibrary
Imports ASBaseLibrary.GeneralHelpers
Imports ASBaseLibrary.GeometryHelpers
Imports ASBaseLibrary.ConstructionHelpers
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib


Imports System.Runtime.InteropServices

Partial Public Class TrimmerConnectionDouble
    Inherits ASRuleBase

    ''' <summary>
    ''' Created through the joint at the start of CreateObjects and handed back as the joint's
    ''' created objects just before SaveData.
    ''' </summary>
    Private m_ResultObjects As AstObjectsArr
    ''' <summary>
    ''' Holds the joint's input array; index 0 is the main member and indexes 1 and 2 are the two
    ''' secondaries.
    ''' </summary>
    Private m_InputObjects As AstObjectsArr
    ''' <summary>
    ''' Created once before the first CreatingObj call and not recreated before the second, so both
    ''' calls see the same array.
    ''' </summary>
    Public BoltsArray As AstObjectsArr
    ''' <summary>
    ''' Set from the two secondaries' table thicknesses: Move when they differ, MoveFirst when the
    ''' second is thicker, MoveSecon when the first is thicker. Equal thicknesses leave all three
    ''' False.
    ''' </summary>
    Public Move, MoveFirst, MoveSecon As Boolean
    ''' <summary>
    ''' Holds the absolute thickness difference, set only when the thicknesses differ and the second
    ''' secondary's web point lies on the first one's web plane; otherwise it stays 0. Example: 2.0
    ''' and 1.5 give 0.5.
    ''' </summary>
    Public MoveDist As Double
    Private thick1, thick2 As Double

#Region "Automation Manager"

    Public Overrides Sub CreateObjects()
        MyBase.CreateObjects()

        Try
            ' A non-standard cleat turns UseRCR off, and swapping the cleat side turns both
            ' countersunk-bolt options for the secondaries off.
            If StandardCleat = False Then UseRCR = False
            If SwapCleatSide = True Then
                UseCSKBoltSec = False
                UseCSKBoltSec2 = False
            End If

            ' Reset on every run, because MoveDist is only assigned when the webs are found
            ' coplanar below and would otherwise keep an earlier value.
            MoveDist = 0


            'Create Objects Array and declare eventual MIDDLE AND SECONDARY MEMBERS'CROSS SECTION
            'Doubler is the Ist Secondary member
            'WCP is the 2nd Secondary Member
            m_ResultObjects = ThisJoint.CreateObjectsArray
            m_Main_Member = ThisJoint.InputObjects(0)
            MainMemberName = m_Main_Member.getProfType.getSectionName
            m_Secondary_Member1 = ThisJoint.InputObjects(1)
            SecMember1Name = m_Secondary_Member1.getProfType.getSectionName
            m_Secondary_Member2 = ThisJoint.InputObjects(2)
            SecMember2Name = m_Secondary_Member2.getProfType.getSectionName
            ' HotRolledExist must be set here, before Validations runs, because its name check and
            ' flush-top check are skipped when it is True.
            If m_TCObject.MemberAvailability(m_Main_Member) = False Then
                HotRolledExist = True
            Else
                HotRolledExist = False
            End If


            ' Only the first secondary's name prefix decides MetsecExist, and a non-MET first
            ' secondary also forces UseRCR off. A name shorter than three characters throws here
            ' and ends in the Catch.
            If m_Secondary_Member1.getProfType.getSectionName.Substring(0, 3) = "MET" Then
                MetsecExist = True
            Else
                MetsecExist = False
                UseRCR = False
            End If

            Dim ErrorString As String = ""
            ' Validations has the caption as its third parameter, so that argument is skipped and
            ' only the message comes back. Each secondary is checked separately against the main
            ' member.
            If Not Validations(m_Main_Member, m_Secondary_Member1, , ErrorString) Then
                MsgBox(ErrorString)
                Throw New CancelRuleException()

            End If

            If Not Validations(m_Main_Member, m_Secondary_Member2, , ErrorString) Then
                MsgBox(ErrorString)
                Throw New CancelRuleException()

            End If

            ' validation2 takes the message as its fourth parameter, so the same variable is
            ' passed positionally.
            If Not validation2(m_Main_Member, m_Secondary_Member1, m_Secondary_Member2, ErrorString) Then
                MsgBox(ErrorString)
                Throw New CancelRuleException()


            End If

            ' Exact name match; any other section name leaves the flag False.
            If SecMember1Name = "HIS WCP" Then
                WCPExist1 = True
            Else
                WCPExist1 = False
            End If
            If SecMember2Name = "HIS WCP" Then
                WCPExist2 = True
            Else
                WCPExist2 = False
            End If

            '-----------------------INITIALIZE VARIABLES----------------------------------
            m_InputObjects = ThisJoint.InputObjects
            Dim Main_Member As StraightBeam                 'Main Member
            Dim Ist_Secondary_Member As StraightBeam                 'Secondary Member
            Dim IInd_Secondary_Member As StraightBeam                 'Secondary Member

            Main_Member = m_InputObjects(0)
            Ist_Secondary_Member = m_InputObjects(1)
            IInd_Secondary_Member = m_InputObjects(2)

            ' Each search matches the section name in column 2, and the thickness is read from
            ' column 4 of the match.
            Dim Profiles As New DSCODBCCOMLib.OdbcTable
            Profiles.SetCurrent("AstorRules.UK_SPT_ColdRolled_Profiles")
            Profiles.AddSearchCriteria(2, SecMember1Name)
            Profiles.Search()
            thick1 = Profiles.GetAt(4)
            Profiles.AddSearchCriteria (2,SecMember2Name)
            Profiles.Search()
            thick2 = Profiles.GetAt(4)

            ' Exact comparison of the two table values; any difference, however small, takes the
            ' Move branch.
            If thick1 - thick2 = 0 Then
                Move = False
            Else
                Move = True
                Dim ptSec1Start As New Point3d
                Dim ptSec2Start As New Point3d
                Dim vecSec1Start As New Vector3d
                Dim vecSec2Start As New Vector3d
                Dim CoordMain As CS3d
                Dim VecToIntersectPlanes As New Vector3d
                CoordMain = Main_Member.getSysCSEnd
                VecToIntersectPlanes.setFrom(CoordMain.XAxis)

                Ist_Secondary_Member.getRefAxisWCS(eProfRefAxis.eProfRefAxis_Web, ptSec1Start, vecSec1Start)
                IInd_Secondary_Member.getRefAxisWCS(eProfRefAxis.eProfRefAxis_Web, ptSec2Start, vecSec2Start)

                Dim PnWebPrimary As New planeClass
                ' This plane passes through the first secondary member's web axis point, with its
                ' normal along the main member's X axis. The 0.1 tolerance decides whether the
                ' second member's web lies in it.
                PnWebPrimary.CreateFromPointAndNormal(ptSec1Start, VecToIntersectPlanes)

                ' The difference is stored only when the webs line up along the main member.
                ' Offset webs leave MoveDist at 0 even though Move is True.
                If PnWebPrimary.PointIsOnPlaneTol(ptSec2Start, 0.1) = True _
                Then MoveDist = Math.Abs(thick1 - thick2)
            End If

            ' With thick1 2.0 and thick2 1.5, MoveSecon is True and MoveFirst False; swapped
            ' values reverse them.
            If thick1 > thick2 Then
                MoveSecon = True
            Else
                MoveSecon = False
            End If

            If thick2 > thick1 Then
                MoveFirst = True
            Else
                MoveFirst = False
            End If

            Dim CornerEnd1 As eBeamEnd
            Dim CornerEnd2 As eBeamEnd
            Dim CleatRole As Role
            ' The returned frame is not kept. The call is made for the member end it gives in
            ' CornerEnd1, which CreatingObj then receives.
            Ist_Secondary_Member.GetOuterCS(Main_Member, CornerEnd1)

            '**********************************************************************************************
            'SLIDING HOLES ARE NOT APPROPRIATE FOR COMBINATION LOADING
            'FOR THIS REASON IS UTILIZED ONE TYPE OF CONNECTION (THE WORST) AT ALL TIMES FOR FRONT AND 
            'BACK WEB
            'FOR SIDE WEBS SIZE IS CHANGED DEPENDING BOLTS DIAMETER
            '**********************************************************************************************


            Dim Sec_Memb As StraightBeam

            CleatRole = ConstructRole(CleatModelRole, 203, False)
            TrimmerConnection.EnableBeamAttributes(CleatRole)
            BoltsArray = ThisJoint.CreateObjectsArray

            CreatingObj(Main_Member, Ist_Secondary_Member, CleatRole, Sec_Memb, CornerEnd1, "ONE")



            Dim SecMember As StraightBeam
            IInd_Secondary_Member.GetOuterCS(Main_Member, CornerEnd2)
            ' The second secondary gets a role built separately with the same arguments before its
            ' own CreatingObj call. The labels ONE and TWO tell the two calls apart.
            CleatRole = ConstructRole(CleatModelRole, 203, False)
            TrimmerConnection.EnableBeamAttributes(CleatRole)
            CreatingObj(Main_Member, IInd_Secondary_Member, CleatRole, SecMember, CornerEnd2, "TWO")
            '-----------------SAVE INPUT DATA----------------------------------------

            ThisJoint.CreatedObjects() = m_ResultObjects
            ThisJoint.SaveData(Me)
            Dialogs.UpdateDisplays()


        Catch ex As Exception
            ' Every failure ends as a CancelRuleException. The validation cancels above have
            ' already shown their message; any other failure shows its own.
            If Not TypeOf ex Is CancelRuleException Then ThisJoint.DisplayStringMessage(ex.Message, False)
            Throw New CancelRuleException

        End Try
    End Sub
    ''' <summary>
    ''' Sets the title and first-page bitmap from resource numbers, adds six pages in this order,
    ''' then lets the base class finish. Any error is shown and the rule is cancelled.
    ''' </summary>
    Public Overrides Sub GetUserPages (pagesRet As RulePageArray, pPropSheetData As PropertySheetData)
        Try
            ApplicationPrompt = 91030
            Dialogs.MainTitle = ApplicationPrompt
            Dialogs.FirstPageBitmap = 21504

            'Pages added when starting the rule for the first time

            Dialogs.Add(New SettingOut1DoublePage, 91028)
            Dialogs.Add(New SettingOut2DoublePage, 91029)
            Dialogs.Add(New PackerDoublePage, 91032)
            Dialogs.Add(New AutoFormDoublePage, 91024)
            Dialogs.Add(New DoubleCleatPage, 91057)
            Dialogs.Add(New DoubleCleatPage2, 91058)


            MyBase.GetUserPages (pagesRet, pPropSheetData)

        Catch ex As Exception
            ThisJoint.DisplayStringMessage (ex.Message, False)
            Throw New CancelRuleException
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Returns False on the first failed check and fills the ByRef caption and message. The checks
    ''' run in order: secondary availability, matching name characters 1 to 3 (skipped when
    ''' HotRolledExist), perpendicular X axes, then flush tops (skipped when HotRolledExist).
    ''' </summary>
    Public Function Validations(ByVal MainMember As StraightBeam,
                               ByVal SecondaryMember As StraightBeam,
                               Optional ByRef ErrorMsgBoxCaption As String = "",
                               Optional ByRef ErrorString As String = "") As Boolean

        Dim SecondaryMemberName As String

        SecondaryMemberName = SecondaryMember.getProfType.getSectionName
        If m_TCObject.MemberAvailability(SecondaryMember) = False Then
            ErrorMsgBoxCaption = DatabaseUtilities.GetGUIString(83563)
            ErrorString = DatabaseUtilities.GetGUIString(83039) & " " & SecondaryMemberName & " " & _
                    DatabaseUtilities.GetGUIString(91014)

            Return False
        Else
            If HotRolledExist = False Then
                ' This compares characters 1 to 3 of the secondary's name and the MainMemberName
                ' field, so that field must be set before calling. Names shorter than four
                ' characters throw here.
                If SecondaryMemberName.Substring(1, 3) <> MainMemberName.Substring(1, 3) Then
                    ErrorMsgBoxCaption = DatabaseUtilities.GetGUIString(91017)
                    ErrorString = DatabaseUtilities.GetGUIString(91031)
                    Return False
                End If
            End If

        End If

        Dim vecxStrSec As Vector3d ' vector along the longitudinal direction of the beam
        Dim vecxStrMain As Vector3d ' vector along the longitudinal direction of the beam

        ' These are the X axes of each member's end frame; the perpendicular test compares
        ' directions only, not positions.
        vecxStrMain = MainMember.getSysCSEnd.XAxis
        vecxStrSec = SecondaryMember.getSysCSEnd.XAxis

        ' if beam are not perpendicular
        If vecxStrMain.IsPerpendicularTo(vecxStrSec) = False Then
            ErrorMsgBoxCaption = DatabaseUtilities.GetGUIString(91017)
            ErrorString = DatabaseUtilities.GetGUIString(91018)
            Return False

        End If

        ' Builds the plane of the main member's top from its cross-section centre at the minus
        ' end, moved half the depth along its Z axis, with that Z axis as the normal. The
        ' secondary's centre is moved half its own depth along the same main Z axis and must lie
        ' within 0.1 of that plane. Example: a main member of depth 200 centred at height 0 gives
        ' a plane at 100, so a secondary of depth 150 passes only if it is centred near 25.
        If HotRolledExist = False Then
            Dim CorrectWeb As Vector3d
            Dim CorrectCL As Point3d
            CorrectWeb = New Vector3d
            Dim Web As Vector3d

            Dim CS3d1 As CS3d
            Dim plnPrimary As planeClass
            CS3d1 = MainMember.getSysCSEnd

            Web = New Vector3d
            CorrectWeb.setFrom(CS3d1.ZAxis)
            CorrectCL = New Point3d
            Web.setFrom(CS3d1.ZAxis)
            CorrectCL = CrossSectionCentre(MainMember, eBeamEnd.eBeamEnd_minus)
            Web.Normalize()
            Web.Multiply(MainMember.getProfType.getGeometricalData(eProfCommonData.eProfCommonData_Depth) / 2)
            CorrectCL.Add(Web)
            plnPrimary = New planeClass
            plnPrimary.CreateFromPointAndNormal(CorrectCL, CorrectWeb)
            Dim SecCL As Point3d
            SecCL = New Point3d
            SecCL = CrossSectionCentre(SecondaryMember, eBeamEnd.eBeamEnd_minus)
            ' Web is reset from the main frame before scaling, because it still holds the main
            ' member's half-depth offset.
            Web.setFrom(CS3d1.ZAxis)
            Web.Normalize()
            Web.Multiply(SecondaryMember.getProfType.getGeometricalData _
                                                (eProfCommonData.eProfCommonData_Depth) / 2)
            SecCL.Add(Web)
            If plnPrimary.PointIsOnPlaneTol(SecCL, 0.1) = False Then
                ErrorMsgBoxCaption = DatabaseUtilities.GetGUIString(91017)
                ErrorString = DatabaseUtilities.GetGUIString(91019)
                Return False
            End If


        End If
        Return True

    End Function

    ''' <summary>
    ''' The check of secondary 2 beyond Validations: it must meet the main member from the side
    ''' opposite secondary 1.
    ''' </summary>
    Public Function validation2(ByVal MainMember As StraightBeam,
                                ByVal SecondaryMember1 As StraightBeam,
                                ByVal SecondaryMember2 As StraightBeam,
                                Optional ByRef ErrorString As String = "",
                                Optional ByRef ErrorMsgBoxCaption As String = "") As Boolean

        ' The outer frames' Z axes point out of each secondary's end toward the main member. From
        ' opposite sides they cancel, so their sum lies in the plane normal to the first one.
        Dim End1, End2 As eBeamEnd
        ' Example: unit Z axes (0,0,1) and (0,0,-1) sum back to the origin and pass. Two
        ' secondaries on the same side give an offset of 2 along the normal and fail the 0.001
        ' tolerance.
        Dim CS3d1 As CS3d = SecondaryMember1.GetOuterCS(MainMember, End1)
        Dim CS3d2 As CS3d = SecondaryMember2.GetOuterCS(MainMember, End2)
        Dim SumOfZ As Point3d = CS3d1.Origin
        Dim plnAcross As New planeClass
        plnAcross.CreateFromPointAndNormal(SumOfZ, CS3d1.ZAxis)
        SumOfZ.Add(CS3d1.ZAxis)
        SumOfZ.Add(CS3d2.ZAxis)
        If plnAcross.PointIsOnPlaneTol(SumOfZ, 0.001) = False Then
            ErrorMsgBoxCaption = DatabaseUtilities.GetGUIString(91017)
            ErrorString = DatabaseUtilities.GetGUIString(91020)
            Return False
        End If
        Return True

    End Function

End Class

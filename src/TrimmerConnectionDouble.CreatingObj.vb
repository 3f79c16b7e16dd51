' Builds one side of a double trimmer connection where a secondary member meets a main member.
' Depending on the settings it makes either a formed end welded to the secondary or a separate
' cleat, plus optional packing, shortenings and contour cuts on the secondary, and bolts through
' the secondary and the main member. CreatingObj reads the side's settings chosen by SEL and has
' CleatMatch look up the dimensions. It then derives all points from frames at the connected end
' and appends each part, weld, bolt and cut to m_ResultObjects. The shared BoltsArray carries side
' ONE's cleat forward, so the call for side TWO can bolt both cleats and the main member together.
Imports System.Math
Imports ASBaseLibrary
Imports AstSteelAutomationLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib
Imports StraightBeam = AstSteelAutomationLib.StraightBeam

Partial Public Class TrimmerConnectionDouble
    Inherits ASRuleBase

    ''' <summary>
    ''' Creates the parts for one side. SEL "ONE" reads TrimmerCleatClass, TrimmerCleatSize,
    ''' SwapCleatOrient, BackMarkSecondary, WCPExist1 and UseCSKBoltSec. Any other value reads the
    ''' "2" variants, though later steps test for "TWO" explicitly. tempEnd is the secondary end at
    ''' the main member. Cleat is reassigned only on the path without a formed end; on the
    ''' formed-end path the welded part is Cleat1.
    ''' </summary>
    Private Sub CreatingObj(MainMember As StraightBeam, SecondaryMember As StraightBeam, CleatRole As Role, Cleat As StraightBeam, tempEnd As eBeamEnd, SEL As String)
        Dim Cleat1 As StraightBeam
        Dim PPPlate2 As StraightBeam
        Dim PlateOnNS As plate
        Dim WeldNormShortening As Double
        Dim WeldNormShorteningSec2 As Double
        Dim SecShortPosString As String
        Dim OffsetSup As Double
        Dim SecShortClear As Double

        Dim ClassName As String
        Dim CleatSec As String
        Dim SwapCleatOrientation As Boolean
        Dim ShearPlateBackMark As Double
        ' WCPExist picks the formed-end path. On it the cleat is welded to the secondary, and the
        ' secondary is cut at a plane through the formed end instead of by the setout rule.
        Dim WCPExist As Boolean = If(SEL = "ONE", WCPExist1, WCPExist2)
        If SEL = "ONE" Then
            ClassName = TrimmerCleatClass
            CleatSec = TrimmerCleatSize
            SwapCleatOrientation = SwapCleatOrient
            ShearPlateBackMark = BackMarkSecondary
        Else
            ClassName = TrimmerCleatClass2
            CleatSec = TrimmerCleatSize2
            SwapCleatOrientation = SwapCleatOrient2
            ShearPlateBackMark = BackMarkSecondary2
        End If
        Dim CS3dSec As CS3d
        Dim MemberEndCopy_1 As CS3d = New CS3d()
        Dim CS3dPack As CS3d = New CS3d()
        Dim CS3dCleat As CS3d = New CS3d()
        Dim CS3dBolt As CS3d = New CS3d()
        Dim CS3dHSS As CS3d = New CS3d()

        Dim CleatRoleFE As Role
        Dim OtherObj As CS3d = New CS3d()
        ' The outer frame is copied into MemberEndCopy_1 before CS3dSec's origin is moved, so
        ' MemberEndCopy_1.Origin keeps the original end point for every short/long test below.
        CS3dSec = SecondaryMember.GetOuterCS(MainMember, tempEnd)
        MemberEndCopy_1.setFrom(CS3dSec)
        Dim EndOnMainBeam As eBeamEnd = tempEnd

        Dim WebVector As Vector3d = New Vector3d()
        Dim Pnt As Point3d = New Point3d()
        Dim Pnt1 As Point3d = New Point3d()
        Dim Pnt2 As Point3d = New Point3d()
        Dim PointBegin As Point3d = New Point3d()
        Dim Vect As Vector3d = New Vector3d()

        Dim PackThickness As Double
        ' UseLHS gates the packing plates and the CSK bolt type further down; RCR welding turns it
        ' off whatever the side's flag says.
        Dim UseLHS As Boolean = If(SEL = "ONE", UseCSKBoltSec, UseCSKBoltSec2)
        If UseRCR = True Then UseLHS = False
        ' Pnt and Pnt1 hold the section centres at ends 1 and 2, and PointBegin is a point on the
        ' web reference axis.
        Pnt = GeometryHelpers.CrossSectionCentre(SecondaryMember, eBeamEnd.eBeamEnd_1)
        Pnt1 = GeometryHelpers.CrossSectionCentre(SecondaryMember, eBeamEnd.eBeamEnd_2)
        SecondaryMember.getRefAxisWCS(eProfRefAxis.eProfRefAxis_Web, PointBegin, Vect)

        Dim WebToBeam As Vector3d
        ' WebToBeam points from the free end towards the connected end, and Pnt2 starts at the
        ' free-end centre, so the axis below runs along the member into the main member.
        If tempEnd = eBeamEnd.eBeamEnd_1 Then
            WebToBeam = Pnt.Subtract(Pnt1)
            Pnt2.setFrom(Pnt1)
        Else
            WebToBeam = Pnt1.Subtract(Pnt)
            Pnt2.setFrom(Pnt)
        End If

        Dim WebToBeamAxis As Axis
        WebToBeamAxis = New Axis(WebToBeam, Pnt2)
        Dim WbPnt As Point3d
        WbPnt = New Point3d()
        ' WbPnt becomes the point where the secondary's centre line meets the main member.
        WebToBeamAxis.IntersectWithBeam(MainMember, WbPnt, 0, True, True)
        Dim PlanePnt As plane
        PlanePnt = New plane()
        ' The web reference point is projected onto the plane through WbPnt normal to the member,
        ' which gives CS3dSec an origin at the meeting point on the web line.
        PlanePnt.CreateFromPointAndNormal(WbPnt, WebToBeam)
        Pnt2.setFrom(PointBegin)
        Pnt2.orthoProject(PlanePnt)
        CS3dSec.Origin = Pnt2
        Dim ChkBot As String
        ' The end is "short" when the original outer end point already lies within 1 of that
        ' plane, otherwise "long"; ChkBot later sets the formed-end contour lengths.
        If PlanePnt.PointIsOnPlaneTol(MemberEndCopy_1.Origin, 1) Then
            ChkBot = "short"
        Else
            ChkBot = "long"

        End If

        ' For hot-rolled members the test is redone on a line half the secondary width off the
        ' centre, and its result is reversed: an end point off that plane gives "short", on it
        ' gives "long".
        If HotRolledExist = True Then
            Dim Ender As Point3d = New Point3d()
            Dim CS3dYOutSec As CS3d = New CS3d()
            Dim YAxisOut As Vector3d = New Vector3d()
            Dim SysCS As CS3d = New CS3d()
            Dim WebSecConIns As Point3d = New Point3d()
            Dim WebSecConOut As Point3d = New Point3d()
            Dim VectEndAx As Vector3d = New Vector3d()
            Dim tempVect As Vector3d = New Vector3d()
            WebSecConIns = GeometryHelpers.CrossSectionCentre(SecondaryMember, eBeamEnd.eBeamEnd_1)
            WebSecConOut = GeometryHelpers.CrossSectionCentre(SecondaryMember, eBeamEnd.eBeamEnd_2)
            If tempEnd = eBeamEnd.eBeamEnd_1 Then
                VectEndAx = WebSecConIns.Subtract(WebSecConOut)
            Else
                VectEndAx = WebSecConOut.Subtract(WebSecConIns)
            End If

            ' SysCS has X along the member towards the connected end, Y from the system end
            ' frame's Z axis and Z as their cross product; CS3dHSS is built the same way later.
            VectEndAx.Normalize()
            SysCS.XAxis = VectEndAx
            tempVect.setFrom(SecondaryMember.getSysCSEnd.ZAxis)
            SysCS.YAxis = tempVect
            SysCS.ZAxis = SysCS.XAxis.CrossProduct(SysCS.YAxis)
            CS3dYOutSec.setFrom(SysCS)
            YAxisOut.setFrom(CS3dYOutSec.YAxis)
            YAxisOut.Normalize()
            Dim WebSecTh As Double
            ' Despite the variable's name, the value read is the profile width, so Ender ends up
            ' half the width off the centre line.
            WebSecTh = SecondaryMember.getProfType.getGeometricalData(eProfCommonData.eDataWidth)
            YAxisOut.Multiply(WebSecTh / 2)
            Ender.setFrom(GeometryHelpers.CrossSectionCentre(SecondaryMember, eBeamEnd.eBeamEnd_0))
            Ender.Add(YAxisOut)
            Dim EndPointLn As Axis = New Axis(CS3dYOutSec.XAxis, Ender)
            Dim WPPnt As Point3d
            WPPnt = New Point3d()
            EndPointLn.IntersectWithBeam(MainMember, WPPnt, 0, True, True)
            Dim PlanePntSed As plane
            PlanePntSed = New plane()
            PlanePntSed.CreateFromPointAndNormal(WPPnt, CS3dYOutSec.XAxis)
            Ender.orthoProject(PlanePntSed)
            CS3dYOutSec.Origin = Ender
            If Not PlanePntSed.PointIsOnPlaneTol(MemberEndCopy_1.Origin, 1) Then
                ChkBot = "short"
            Else
                ChkBot = "long"

            End If

        End If

        ' getCleat fills the shared CleatMatch from the two members and ChkBot; the gauge lines,
        ' end distances, thicknesses, section and plate names and bolt data used below all come
        ' from it.
        Call CleatMatch.getCleat(MainMember, SecondaryMember, ChkBot)

        PackThickness = CleatMatch.PPThickness
        Dim CleatFlangGuageSv As Double
        CleatFlangGuageSv = CleatMatch.CltGuageLineFlang
        ' Outward forming reduces the flange gauge by the member thickness, e.g. 50 - 6 = 44. The
        ' main-member bolt offset adds SecMemThick back, giving 50 rather than 56.
        If AutoFormDirection = "AutoformOut" Then
            CleatMatch.CltGuageLineFlang = CleatMatch.CltGuageLineFlang - CleatMatch.SecMemThick
        End If
        ' Only the two gauge lines and the two end distances are restored at the end of the
        ' method. Any change made to CleatMatch here, or by the AutoformOut adjustment, must be
        ' undone there too, or later readers of CleatMatch see the altered values.
        Dim CleatWebGuageSv As Double
        CleatWebGuageSv = CleatMatch.CltGuageLineWeb
        Dim EndDistTP As Double
        Dim EndDistBP As Double
        EndDistTP = CleatMatch.EndDistTop
        EndDistBP = CleatMatch.EndDistBot
        ' Non-standard cleats replace the matched gauge lines with the back marks, overriding the
        ' outward-forming change above. On hot-rolled members the edge distances also replace the
        ' end distances.
        If StandardCleat = False Then
            CleatMatch.CltGuageLineWeb = ShearPlateBackMark
            CleatMatch.CltGuageLineFlang = BackMarkMain
            If HotRolledExist = True Then
                CleatMatch.EndDistTop = EdgeDistanceTop
                CleatMatch.EndDistBot = EdgeDistanceBottom
            End If

        End If

        ' After a quarter turn about Z and a half turn about X, the frame is copied into the pack,
        ' cleat, bolt and tab frames, so each of them starts from this orientation before CS3dSec
        ' is replaced below.
        CS3dSec.RotateCSAroundZ(PI / 2)
        CS3dSec.RotateCSAroundX(PI)
        CS3dPack.setFrom(CS3dSec)
        CS3dCleat.setFrom(CS3dSec)
        CS3dBolt.setFrom(CS3dSec)
        OtherObj.setFrom(CS3dSec)
        WebVector.setFrom(CS3dSec.XAxis)

        Pnt.setFrom(CS3dSec.Origin)
        Pnt1.setFrom(CS3dSec.Origin)

        If StandardCleat = True OrElse HotRolledExist = False Then

            WebVector.Normalize()
            WebVector.Multiply(CleatMatch.GaugeLineWeb2 + CleatMatch.EndDistTop)
            Pnt.Add(WebVector)
            WebVector.Normalize()
            WebVector.Multiply(CleatMatch.GaugeLineWeb1 - CleatMatch.EndDistBot)
            Pnt1.Add(WebVector)

        Else
            Dim FixingBoltDistance As Double
            FixingBoltDistance = CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1
            WebVector.Normalize()
            WebVector.Multiply(CleatMatch.GaugeLineWeb2 - (FixingBoltDistance / 2) + FixingBoltCentres / 2 + CleatMatch.EndDistTop)
            Pnt.Add(WebVector)
            WebVector.Normalize()
            WebVector.Multiply(CleatMatch.GaugeLineWeb1 + (FixingBoltDistance / 2) - FixingBoltCentres / 2 - CleatMatch.EndDistBot)
            Pnt1.Add(WebVector)

        End If
        Dim SecCs As CS3d
        SecCs = New CS3d()
        ' SecCs takes the secondary's system end axes with the projected origin. Its Y axis is the
        ' web-normal direction for the later thickness, pack and move offsets, and CS3dSec takes
        ' its axes and is then reoriented.
        SecCs = SecondaryMember.getSysCSEnd
        SecCs.Origin = CS3dSec.Origin
        CS3dSec.setFrom(SecCs)

        Dim ThickShiftSec2 As Vector3d
        ThickShiftSec2 = New Vector3d()
        ' A mirrored section flips CS3dSec's Y axis; SecCs is not flipped.
        If SecondaryMember.CrossSectionMirrored = True Then
            ThickShiftSec2.setFrom(CS3dSec.YAxis)
            ThickShiftSec2.Multiply(-1)
            CS3dSec.YAxis = ThickShiftSec2
        End If
        If tempEnd = eBeamEnd.eBeamEnd_1 Then CS3dSec.RotateCSAroundZ(PI)
        CS3dSec.RotateCSAroundY(PI / 2)
        ' Both cleat end points move off the reference line by the secondary thickness along SecCs
        ' Y, e.g. by 6 for a 6 thick member.
        ThickShiftSec2.setFrom(SecCs.YAxis)
        ThickShiftSec2.Normalize()
        ThickShiftSec2.Multiply(CleatMatch.SecMemThick)
        Pnt1.Add(ThickShiftSec2)
        Pnt.Add(ThickShiftSec2)

        Dim UseUB As Boolean = False
        ' Sections whose name starts with "ULT" get no separate plate when no pack section is
        ' matched. Substring(0, 3) needs a section name of at least three characters.
        If SecondaryMember.getProfType.getSectionName.Substring(0, 3) = "ULT" Then
            UseUB = True
        Else
            UseUB = False
        End If
        ' With no matched pack section and a non-ULT member, a rectangular plate of
        ' HPlateThickness is used. PackThickness then holds that thickness in place of
        ' PPThickness for every later offset.
        If CleatMatch.PlateName = "none" And UseUB = False Then
            PackThickness = HPlateThickness
            PackPlateTabExist = True
        Else
            PackPlateTabExist = False
        End If

        ' Packing is built only without a formed end and with UseLHS. In both branches the cleat
        ' points first move by PackThickness along SecCs Y, so the cleat sits outside the pack.
        If WCPExist = False AndAlso UseLHS Then

            ' For a ULT section with no matched pack, only the PPThickness gap is left and no
            ' plate is made.
            If CleatMatch.PlateName = "none" And UseUB = True Then
                Dim UpOffset As Vector3d
                UpOffset = New Vector3d()
                UpOffset.setFrom(SecCs.YAxis)
                UpOffset.Normalize()
                UpOffset.Multiply(PackThickness)
                Pnt.Add(UpOffset)
                Pnt1.Add(UpOffset)
            Else
                Dim PackRole As Role

                Dim VectPpThickN As Vector3d = New Vector3d()
                Dim Pp1 As Point3d = New Point3d()
                Dim Pp2 As Point3d = New Point3d()

                VectPpThickN.setFrom(SecCs.YAxis)
                VectPpThickN.Normalize()
                VectPpThickN.Multiply(PackThickness)
                Pnt.Add(VectPpThickN)
                Pnt1.Add(VectPpThickN)

                ' Pp2 and Pp1 span the pack along X using the pack end distances, e.g. 90 + 25 =
                ' 115 and 30 - 25 = 5. They then move to mid-pack plus web thickness, e.g. 10 / 2
                ' + 6 = 11, and sideways by the web gauge line, reversed at end 1.
                VectPpThickN.setFrom(CS3dPack.XAxis)
                Pp2.setFrom(CS3dPack.Origin)
                Pp1.setFrom(CS3dPack.Origin)

                VectPpThickN.Normalize()
                VectPpThickN.Multiply(CleatMatch.GaugeLineWeb2 + CleatMatch.PPTopEndDist)
                Pp2.Add(VectPpThickN)
                VectPpThickN.Normalize()
                VectPpThickN.Multiply(CleatMatch.GaugeLineWeb1 - CleatMatch.PPBotEndDist)
                Pp1.Add(VectPpThickN)
                VectPpThickN.setFrom(SecCs.YAxis)
                VectPpThickN.Normalize()
                VectPpThickN.Multiply((PackThickness / 2) + CleatMatch.SecMemThick)
                Pp2.Add(VectPpThickN)
                Pp1.Add(VectPpThickN)
                ' CS3dPack is reset from the reoriented CS3dSec and turned a quarter about X. The
                ' rectangular plate frame below starts as a copy of it.
                CS3dPack.setFrom(CS3dSec)
                VectPpThickN.setFrom(SecCs.XAxis)
                VectPpThickN.Normalize()
                If tempEnd = eBeamEnd.eBeamEnd_1 Then VectPpThickN.Multiply(-1)
                VectPpThickN.Multiply(CleatMatch.CltGuageLineWeb)
                Pp1.Add(VectPpThickN)
                Pp2.Add(VectPpThickN)

                CS3dPack.RotateCSAroundX(PI / 2)

                If CleatMatch.PlateName = "none" And UseUB = False Then
                    Dim constuctPackOnNS As Role
                    Dim NsPackPlateLength As Double
                    Dim NsPackPlateWidth As Double
                    Dim NsPackPlateThickness As Double
                    Dim CS3dPlateOnNS As CS3d
                    CS3dPlateOnNS = New CS3d()
                    CS3dPlateOnNS.setFrom(CS3dPack)
                    ' The plate covers both gauge lines plus one end distance at each end, e.g.
                    ' (90 - 30) + 40 + 40 = 140.
                    NsPackPlateLength = (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) + HPlateEndDistance + HPlateEndDistance
                    NsPackPlateWidth = HPlateWidth
                    NsPackPlateThickness = PackThickness

                    ' PlateOffset is the offset normal to the web for the packing plate. It
                    ' starts at 0 or minus the pack thickness, depending on mirroring and the
                    ' end. At end 1, only the mirrored test applies. At end 2, the next block
                    ' reverses that choice.
                    Dim PlateOffset As Double = 0
                    If SecondaryMember.CrossSectionMirrored = True Then PlateOffset = -PackThickness

                    If EndOnMainBeam <> eBeamEnd.eBeamEnd_1 Then
                        If SecondaryMember.CrossSectionMirrored = True Then
                            PlateOffset = 0
                        Else
                            PlateOffset = -PackThickness
                        End If
                    End If

                    ' The web thickness is added away from zero: 0 becomes +SecMemThick, and
                    ' -PackThickness becomes -PackThickness - SecMemThick. Example: pack 10 and
                    ' web 6 give +6 or -16.
                    If PlateOffset = 0 Then
                        PlateOffset = PlateOffset + CleatMatch.SecMemThick

                    Else
                        PlateOffset = PlateOffset - CleatMatch.SecMemThick
                    End If

                    ' A moved side pushes the plate further in the direction of its offset's sign,
                    ' e.g. +6 with MoveDist 20 becomes +26 and -16 becomes -36. Side ONE needs
                    ' MoveFirst and side TWO needs MoveSecon.
                    If Move = True And MoveFirst = True And SEL = "ONE" And UseLHS = True Then
                        If PlateOffset > 0 Then
                            PlateOffset = PlateOffset + MoveDist
                        Else
                            PlateOffset = PlateOffset - MoveDist
                        End If
                    End If
                    If Move = True And MoveSecon = True And SEL = "TWO" And UseLHS = True Then
                        If PlateOffset > 0 Then
                            PlateOffset = PlateOffset + MoveDist
                        Else
                            PlateOffset = PlateOffset - MoveDist
                        End If
                    End If
                    Dim ShiftTo As Vector3d = New Vector3d()
                    ShiftTo.Create((-CleatMatch.GaugeLineWeb2 + ((CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2)), CleatMatch.CltGuageLineWeb, PlateOffset)
                    CS3dPlateOnNS.TranslateCS(ShiftTo)
                    constuctPackOnNS = ConstructionHelpers.ConstructRole(NSPackPlateModelRole, eClassType.eClsTypePlate, False)
                    constuctPackOnNS.Attribute(eAttributeCodes.eWithFinishingLine) = 1
                    constuctPackOnNS.Attribute(eAttributeCodes.eWithFix3d) = 1
                    constuctPackOnNS.Attribute(eAttributeCodes.eWithFunctionalArea) = 1
                    PlateOnNS = ThisJoint.CreatePlateRectangular(constuctPackOnNS, NsPackPlateLength, NsPackPlateWidth, NsPackPlateThickness, CS3dPlateOnNS)
                    PlateOnNS.Material = NSPackPlateMaterial
                    PlateOnNS.Coating = NSPackPlateCoating
                    PlateOnNS.Denotation = NSPackPlateName

                    ' An empty commodity leaves ItemNumber as it is.
                    If NSPackPlateCommodity <> "" Then
                        PlateOnNS.ItemNumber = NSPackPlateCommodity
                    End If
                    PlateOnNS.Note = NSPackPlateOthers
                    PlateOnNS.MainPartPrefix = PackPlatePrefix
                    m_ResultObjects.Add(PlateOnNS)
                Else

                    ' A matched pack section is made as a straight beam from Pp1 to Pp2. A moved
                    ' side shifts the pack by MoveDist along SecCs Y, matching the shift the cleat
                    ' points get in the branch without a formed end.
                    PackRole = ConstructionHelpers.ConstructRole(PackPlateModelRole, eClassType.eClsTypeStraightBeam, False)
                    EnableBeamAttributes(PackRole)

                    If Move = True And MoveFirst = True And SEL = "ONE" And UseLHS = True Then
                        Dim MoveVec As Vector3d = New Vector3d()
                        MoveVec.setFrom(SecCs.YAxis)
                        MoveVec.Normalize()
                        MoveVec.Multiply(MoveDist)
                        Pp1.Add(MoveVec)
                        Pp2.Add(MoveVec)
                    End If
                    If Move = True And MoveSecon = True And SEL = "TWO" And UseLHS = True Then
                        Dim MoveVec As Vector3d = New Vector3d()
                        MoveVec.setFrom(SecCs.YAxis)
                        MoveVec.Normalize()
                        MoveVec.Multiply(MoveDist)
                        Pp1.Add(MoveVec)
                        Pp2.Add(MoveVec)
                    End If

                    PPPlate2 = ThisJoint.CreateStraightBeam(CleatMatch.PlateClassName, CleatMatch.PlateName, PackRole, Pp1, Pp2, CS3dPack)
                    PPPlate2.Material = PackPlateMaterial
                    PPPlate2.Coating = PackPlateCoating
                    PPPlate2.Denotation = PackPlateName

                    If PackPlateCommodity <> "" Then
                        PPPlate2.ItemNumber = PackPlateCommodity
                    End If

                    PPPlate2.Note = PackPlateOthers
                    PPPlate2.MainPartPrefix = PackPlatePrefix
                    m_ResultObjects.Add(PPPlate2)
                End If
            End If
        End If
        ' At end 1 the two cleat end points swap, and a mirrored section swaps them again, so a
        ' mirrored end-1 connection keeps the original order.
        If tempEnd = eBeamEnd.eBeamEnd_1 Then
            Dim tempC As Point3d
            tempC = New Point3d()
            tempC.setFrom(Pnt)
            Pnt.setFrom(Pnt1)
            Pnt1.setFrom(tempC)
        End If

        If SecondaryMember.CrossSectionMirrored = True Then
            Dim tempC As Point3d
            tempC = New Point3d()
            tempC.setFrom(Pnt)
            Pnt.setFrom(Pnt1)
            Pnt1.setFrom(tempC)
        End If

        ' PointOnFlange keeps the cleat start after the swaps; the setout-based shortening below
        ' measures from it.
        Dim PointOnFlange As Point3d
        PointOnFlange = New Point3d()
        PointOnFlange.setFrom(Pnt)
        ' Inward forming pulls both formed-end points back by the web thickness. Extreme1 and
        ' Extreme2 record the two points before any swap, and the weld point and contour corners
        ' below are picked from them.
        If WCPExist = True Then
            Dim Pnt4 As Point3d = New Point3d()
            Dim orignWeb As Point3d = New Point3d()
            Dim CSFormedEnd As CS3d = New CS3d()
            Pnt4.setFrom(Pnt)
            orignWeb.setFrom(Pnt1)
            CSFormedEnd.setFrom(CS3dSec)

            If AutoFormDirection = "AutoformIn" Then
                ThickShiftSec2.setFrom(SecCs.YAxis)
                ThickShiftSec2.Normalize()
                ThickShiftSec2.Multiply(-CleatMatch.SecMemThick)
                orignWeb.Add(ThickShiftSec2)
                Pnt4.Add(ThickShiftSec2)
            End If
            Dim Extreme1 As Point3d = New Point3d()
            Dim Extreme2 As Point3d = New Point3d()
            Extreme1.setFrom(Pnt4)
            Extreme2.setFrom(orignWeb)

            ' For any direction other than AutoformIn, the points swap, so the formed end starts
            ' at the Pnt side instead of the Pnt1 side. orignWeb also fixes the shortening plane
            ' below.
            If AutoFormDirection <> "AutoformIn" Then
                Dim PntTemp As Point3d = New Point3d()
                PntTemp.setFrom(Pnt4)
                Pnt4.setFrom(orignWeb)
                orignWeb.setFrom(PntTemp)
            End If

            CleatRoleFE = ConstructionHelpers.ConstructRole(FormedEndModelRole, eClassType.eClsTypeStraightBeam, False)
            EnableBeamAttributes(CleatRoleFE)
            Cleat1 = ThisJoint.CreateStraightBeam(CleatMatch.ClassName, CleatMatch.SectionName, CleatRoleFE, orignWeb, Pnt4, CSFormedEnd)
            Cleat1.Material = FormedEndMaterial
            Cleat1.Coating = FormedEndCoating
            Cleat1.Denotation = FormedEndName

            If FormedEndCommodity <> "" Then Cleat1.ItemNumber = FormedEndCommodity

            Cleat1.Note = FormedEndOthers
            Cleat1.BeamOffsetX = 2
            Cleat1.SetBeamRefAxis(eProfRefAxis.eProfRefAxis_Web)
            m_ResultObjects.Add(Cleat1)
            Dim Sec1CenterLine As Point3d
            Sec1CenterLine = New Point3d()

            ' Together the three lines pick Extreme2 for unmirrored end 1 and mirrored end 2, and
            ' Extreme1 for unmirrored end 2 and mirrored end 1.
            If tempEnd = eBeamEnd.eBeamEnd_1 Then Sec1CenterLine.setFrom(Extreme2) Else Sec1CenterLine.setFrom(Extreme1)

            If SecondaryMember.CrossSectionMirrored = True Then Sec1CenterLine.setFrom(Extreme1)

            If SecondaryMember.CrossSectionMirrored = True And tempEnd = eBeamEnd.eBeamEnd_2 Then Sec1CenterLine.setFrom(Extreme2)
            Dim CleatWeld2Role As Role
            Dim CleatWeld As Weld
            CleatWeld2Role = ConstructionHelpers.ConstructRole("weld", eClassType.eClsTypeWeld, False)
            ' A 6.0 eC_TApp weld joins the secondary and the formed end, both held in the objects
            ' array it is connected with.
            CleatWeld = ThisJoint.CreateWeld(CleatWeld2Role, eWeldType.eC_TApp, 6.0, Sec1CenterLine, CSFormedEnd)
            Dim Weld2ArrayObj As AstObjectsArr
            Weld2ArrayObj = ThisJoint.CreateObjectsArray()
            Weld2ArrayObj.Add(SecondaryMember)
            Weld2ArrayObj.Add(Cleat1)
            CleatWeld.Connect(Weld2ArrayObj, 1)
            m_ResultObjects.Add(CleatWeld)
            'BEAM SHORTENING WCP1 START

            Dim WCPShortPlane As plane
            WCPShortPlane = New plane()
            Dim ObjectCS As CS3d
            ObjectCS = New CS3d()
            ' The secondary is cut back at a plane through the formed end's start point, normal to
            ' the outer frame's Z axis at this end.
            ObjectCS = SecondaryMember.GetOuterCS(MainMember, tempEnd)
            WCPShortPlane.CreateFromPointAndNormal(orignWeb, ObjectCS.ZAxis)
            Dim SecondBeamShort As BeamShortening
            SecondBeamShort = SecondaryMember.addBeamShortening(tempEnd, WCPShortPlane)
            m_ResultObjects.Add(SecondBeamShort)
            ' FORMED END WELD START

            Dim ptTmp As Point3d
            Dim ptref As Point3d
            Dim wVector As Vector3d
            Dim uVector As Vector3d
            ptTmp = New Point3d()
            ptref = New Point3d()
            wVector = New Vector3d()
            uVector = New Vector3d()
            ' CS3dHSS is rebuilt like SysCS: X along the member towards the connected end, Y from
            ' the system end Z axis, Z their cross product.
            ptTmp = GeometryHelpers.CrossSectionCentre(SecondaryMember, eBeamEnd.eBeamEnd_1)
            ptref = GeometryHelpers.CrossSectionCentre(SecondaryMember, eBeamEnd.eBeamEnd_2)
            If tempEnd = eBeamEnd.eBeamEnd_1 Then
                wVector = ptTmp.Subtract(ptref)
            Else
                wVector = ptref.Subtract(ptTmp)
            End If
            wVector.Normalize()
            CS3dHSS.XAxis = wVector
            uVector.setFrom(SecondaryMember.getSysCSEnd.ZAxis)
            CS3dHSS.YAxis = uVector
            CS3dHSS.ZAxis = CS3dHSS.XAxis.CrossProduct(CS3dHSS.YAxis)
            Dim oPoint As Point3d = New Point3d()
            Dim oTempVect As Vector3d = New Vector3d()
            ' oPoint ends on the same corner as the weld point: Extreme2 for unmirrored end 1 and
            ' mirrored end 2, otherwise Extreme1.
            oPoint.setFrom(Extreme2)

            If tempEnd = eBeamEnd.eBeamEnd_1 Then oPoint.setFrom(Extreme2)

            If SecondaryMember.CrossSectionMirrored = True And tempEnd = eBeamEnd.eBeamEnd_1 Then oPoint.setFrom(Extreme1)

            If tempEnd = eBeamEnd.eBeamEnd_2 Then oPoint.setFrom(Extreme1)

            If SecondaryMember.CrossSectionMirrored = True And tempEnd = eBeamEnd.eBeamEnd_2 Then oPoint.setFrom(Extreme2)

            ' The first cut is 6 long at a short end. At a long end, a line half the secondary
            ' width along +Y is tested: off the plane gives 6, and on it gives 90 if the main
            ' member is wider than 206 or higher than 70, else 70. Example: a main member 150 wide
            ' and 60 high gives 70.
            If ChkBot = "short" Then WeldNormShortening = 6
            If ChkBot = "long" Then

                Dim EndPoint As Point3d = New Point3d()
                Dim CS3dNew As CS3d = New CS3d()
                Dim oVectorShift As Vector3d = New Vector3d()
                Dim MainBeamWidth As Double
                Dim SecBeamWidth As Double
                Dim MainBeamHeight As Double
                MainBeamWidth = MainMember.getProfType.getGeometricalData(eProfCommonData.eDataWidth)
                SecBeamWidth = SecondaryMember.getProfType.getGeometricalData(eProfCommonData.eDataWidth)
                MainBeamHeight = MainMember.getProfType.getGeometricalData(eProfCommonData.eDataHeight)

                CS3dNew.setFrom(CS3dHSS)
                oVectorShift.setFrom(CS3dNew.YAxis)
                oVectorShift.Normalize()
                oVectorShift.Multiply(SecBeamWidth / 2)
                EndPoint.setFrom(GeometryHelpers.CrossSectionCentre(SecondaryMember, eBeamEnd.eBeamEnd_0))
                EndPoint.Add(oVectorShift)
                Dim LnEndP As Axis = New Axis(CS3dNew.XAxis, EndPoint)
                Dim WPPnt1 As Point3d
                WPPnt1 = New Point3d()
                LnEndP.IntersectWithBeam(MainMember, WPPnt1, 0, True, True)
                Dim PlanePntSec As plane
                PlanePntSec = New plane()
                PlanePntSec.CreateFromPointAndNormal(WPPnt1, CS3dNew.XAxis)
                EndPoint.orthoProject(PlanePntSec)
                CS3dNew.Origin = EndPoint

                If Not PlanePntSec.PointIsOnPlaneTol(MemberEndCopy_1.Origin, 1) Then
                    WeldNormShortening = 6
                Else
                    If MainBeamWidth > 206 Or MainBeamHeight > 70 Then WeldNormShortening = 90 Else WeldNormShortening = 70
                End If

            End If

            ' The contour frame origin steps back from the corner along -X by the cut length
            ' before the cut is made.
            oTempVect.setFrom(CS3dHSS.XAxis)
            oTempVect.Normalize()

            oTempVect.Multiply(-WeldNormShortening)
            oPoint.Add(oTempVect)

            CS3dHSS.Origin = oPoint
            CreateContour(SecondaryMember, WeldNormShortening, 25, CS3dHSS, tempEnd)
            ' FORMED END WELD END
            If SecondaryMember.CrossSectionMirrored = True Or tempEnd = eBeamEnd.eBeamEnd_2 Then oPoint.setFrom(Extreme2) Else oPoint.setFrom(Extreme1)
            ' With the line above, the second cut takes the opposite corner: Extreme1 for
            ' unmirrored end 1 and mirrored end 2, otherwise Extreme2.
            If tempEnd = eBeamEnd.eBeamEnd_2 And SecondaryMember.CrossSectionMirrored = True Then oPoint.setFrom(Extreme1)

            If ChkBot = "short" Then WeldNormShorteningSec2 = 6
            ' The long-end test repeats on the -Y side, so each corner gets its own length by the
            ' same 6, 70 or 90 rule.
            If ChkBot = "long" Then

                Dim EndPoint As Point3d = New Point3d()
                Dim CS3dNew As CS3d = New CS3d()
                Dim oVectorShift As Vector3d = New Vector3d()
                Dim MainBeamWidth As Double
                Dim SecBeamWidth As Double
                SecBeamWidth = SecondaryMember.getProfType.getGeometricalData(eProfCommonData.eDataWidth)

                CS3dNew.setFrom(CS3dHSS)
                oVectorShift.setFrom(CS3dNew.YAxis)
                oVectorShift.Normalize()
                oVectorShift.Multiply(-SecBeamWidth / 2)
                EndPoint.setFrom(GeometryHelpers.CrossSectionCentre(SecondaryMember, eBeamEnd.eBeamEnd_0))
                EndPoint.Add(oVectorShift)
                Dim LnEndP As Axis = New Axis(CS3dNew.XAxis, EndPoint)
                Dim WPPnt1 As Point3d
                WPPnt1 = New Point3d()
                LnEndP.IntersectWithBeam(MainMember, WPPnt1, 0, True, True)
                Dim PlanePntSec As plane
                PlanePntSec = New plane()
                PlanePntSec.CreateFromPointAndNormal(WPPnt1, CS3dNew.XAxis)
                EndPoint.orthoProject(PlanePntSec)
                CS3dNew.Origin = EndPoint

                MainBeamWidth = MainMember.getProfType.getGeometricalData(eProfCommonData.eDataWidth)
                Dim MainBeamHeight As Double
                MainBeamHeight = MainMember.getProfType.getGeometricalData(eProfCommonData.eDataHeight)

                If Not PlanePntSec.PointIsOnPlaneTol(MemberEndCopy_1.Origin, 1) Then
                    WeldNormShorteningSec2 = 6
                Else
                    If MainBeamWidth > 206 Or MainBeamHeight > 70 Then WeldNormShorteningSec2 = 90 Else WeldNormShorteningSec2 = 70
                End If

            End If

            oTempVect.setFrom(CS3dHSS.XAxis)
            oTempVect.Normalize()

            oTempVect.Multiply(-WeldNormShorteningSec2)
            oPoint.Add(oTempVect)

            CS3dHSS.Origin = oPoint
            ' The origin is stepped back along the unturned X axis first; only then is the frame
            ' turned half a turn about X for the second cut.
            CS3dHSS.RotateCSAroundX(PI)
            CreateContour(SecondaryMember, WeldNormShorteningSec2, 25, CS3dHSS, tempEnd)

        Else
            ' Without a formed end, a moved side shifts both cleat points by MoveDist along SecCs
            ' Y. Unlike the pack move, this does not require UseLHS.
            If Move = True And MoveFirst = True And SEL = "ONE" Then
                Dim MoveVec As Vector3d = New Vector3d()
                MoveVec.setFrom(SecCs.YAxis)
                MoveVec.Normalize()
                MoveVec.Multiply(MoveDist)
                Pnt1.Add(MoveVec)
                Pnt.Add(MoveVec)

            End If

            If Move = True And MoveSecon = True And SEL = "TWO" Then
                Dim MoveVec As Vector3d = New Vector3d()
                MoveVec.setFrom(SecCs.YAxis)
                MoveVec.Normalize()
                MoveVec.Multiply(MoveDist)
                Pnt1.Add(MoveVec)
                Pnt.Add(MoveVec)
            End If
            'MIN THICK CALC AND OFFSET CALC START 
            Dim MinThick As Double
            ' MinThick holds the larger of thick1 and thick2.
            If thick1 > thick2 Then MinThick = thick1 Else MinThick = thick2

            ' ShiftInOut starts at 1 and is negated for a mirrored section. It is negated again
            ' for side ONE at end 1 or side TWO at end 2. Example: side ONE, end 1, unmirrored
            ' gives -1, so the offset -MinThick * ShiftInOut becomes +MinThick.
            Dim ShiftInOut As Integer
            ShiftInOut = 1
            If SecondaryMember.CrossSectionMirrored Then ShiftInOut = -1

            If SEL = "ONE" Then
                If EndOnMainBeam = eBeamEnd.eBeamEnd_1 Then ShiftInOut = ShiftInOut * -1
            Else
                If EndOnMainBeam = eBeamEnd.eBeamEnd_2 Then ShiftInOut = ShiftInOut * -1
            End If
            Dim CleatRole2 As Role

            ' Standard cleats use the matched class and section. Swapping sides moves the cleat by
            ' MinThick along CS3dSec Y, in opposite directions for the two sides, and reverses the
            ' end-point order given to CreateStraightBeam.
            If StandardCleat = True Then

                CleatRole2 = ConstructionHelpers.ConstructRole(CleatModelRole, eClassType.eClsTypeStraightBeam, False)
                EnableBeamAttributes(CleatRole2)

                If SwapCleatSide = True Then

                    If SEL = "ONE" Then
                        ThickShiftSec2.setFrom(CS3dSec.YAxis)
                        ThickShiftSec2.Normalize()
                        ThickShiftSec2.Multiply(-MinThick * ShiftInOut)
                        Pnt.Add(ThickShiftSec2)
                        Pnt1.Add(ThickShiftSec2)
                    Else
                        ThickShiftSec2.setFrom(CS3dSec.YAxis)
                        ThickShiftSec2.Normalize()
                        ThickShiftSec2.Multiply(MinThick * ShiftInOut)
                        Pnt.Add(ThickShiftSec2)
                        Pnt1.Add(ThickShiftSec2)

                    End If
                    Cleat = ThisJoint.CreateStraightBeam(CleatMatch.ClassName, CleatMatch.SectionName, CleatRole, Pnt, Pnt1, CS3dSec)

                Else

                    Cleat = ThisJoint.CreateStraightBeam(CleatMatch.ClassName, CleatMatch.SectionName, CleatRole, Pnt1, Pnt, CS3dSec)
                End If

                Cleat.Material = CleatMaterial
                Cleat.Coating = CleatCoating
                Cleat.Denotation = CleatName

                If CleatCommodity <> "" Then
                    Cleat.ItemNumber = CleatCommodity
                End If

                Cleat.Note = CleatOthers
                Cleat.MainPartPrefix = CleatPrefix
            Else
                ' Other cleats use the side's own class, section and orientation settings and the
                ' alternative material set.
                CleatRole2 = ConstructionHelpers.ConstructRole(CleatAltModelRole, eClassType.eClsTypeStraightBeam, False)
                EnableBeamAttributes(CleatRole2)

                ' On hot-rolled members, swapping sides also moves the cleat by OffsetCleat along
                ' -X of CS3dSec. The main-member bolt group gets an OffsetCleat shift under the
                ' same conditions.
                If SwapCleatSide = True AndAlso HotRolledExist = True Then
                    ThickShiftSec2.setFrom(CS3dSec.XAxis)
                    ThickShiftSec2.Normalize()
                    ThickShiftSec2.Multiply(-OffsetCleat)
                    Pnt.Add(ThickShiftSec2)
                    Pnt1.Add(ThickShiftSec2)
                End If

                ' With the orientation swapped, the turn sign is + for side ONE with SwapCleatSide
                ' and for side TWO without it, and - in the other two cases; each is then
                ' multiplied by ShiftInOut.
                If SwapCleatOrientation = True Then
                    If SEL = "ONE" Then
                        If SwapCleatSide = True Then
                            ThickShiftSec2.setFrom(CS3dSec.YAxis)
                            ThickShiftSec2.Normalize()
                            ThickShiftSec2.Multiply(-MinThick * ShiftInOut)
                            Pnt.Add(ThickShiftSec2)
                            Pnt1.Add(ThickShiftSec2)
                            ' The frame is turned a quarter turn before the cleat is made and
                            ' another quarter turn in the same direction after. CS3dSec
                            ' therefore ends up half a turn from its start.
                            CS3dSec.RotateCSAroundX((PI / 2) * ShiftInOut)
                            Cleat = ThisJoint.CreateStraightBeam(ClassName, CleatSec, CleatRole, Pnt1, Pnt, CS3dSec)
                            CS3dSec.RotateCSAroundX((PI / 2) * ShiftInOut)
                        Else
                            CS3dSec.RotateCSAroundX(((-PI) / 2) * ShiftInOut)
                            Cleat = ThisJoint.CreateStraightBeam(ClassName, CleatSec, CleatRole, Pnt, Pnt1, CS3dSec)
                            CS3dSec.RotateCSAroundX(((-PI) / 2) * ShiftInOut)
                        End If
                    Else
                        If SwapCleatSide = True Then
                            ThickShiftSec2.setFrom(CS3dSec.YAxis)
                            ThickShiftSec2.Normalize()
                            ThickShiftSec2.Multiply(MinThick * ShiftInOut)
                            Pnt.Add(ThickShiftSec2)
                            Pnt1.Add(ThickShiftSec2)
                            CS3dSec.RotateCSAroundX(((-PI) / 2) * ShiftInOut)
                            Cleat = ThisJoint.CreateStraightBeam(ClassName, CleatSec, CleatRole, Pnt1, Pnt, CS3dSec)
                            CS3dSec.RotateCSAroundX(((-PI) / 2) * ShiftInOut)
                        Else
                            CS3dSec.RotateCSAroundX((PI / 2) * ShiftInOut)
                            Cleat = ThisJoint.CreateStraightBeam(ClassName, CleatSec, CleatRole, Pnt, Pnt1, CS3dSec)
                            CS3dSec.RotateCSAroundX((PI / 2) * ShiftInOut)
                        End If
                    End If
                Else

                    If SwapCleatSide = True Then
                        If SEL = "ONE" Then
                            ThickShiftSec2.setFrom(CS3dSec.YAxis)
                            ThickShiftSec2.Normalize()
                            ThickShiftSec2.Multiply(-MinThick * ShiftInOut)
                            Pnt.Add(ThickShiftSec2)
                            Pnt1.Add(ThickShiftSec2)

                        Else
                            ThickShiftSec2.setFrom(CS3dSec.YAxis)
                            ThickShiftSec2.Normalize()
                            ThickShiftSec2.Multiply(MinThick * ShiftInOut)
                            Pnt.Add(ThickShiftSec2)
                            Pnt1.Add(ThickShiftSec2)
                        End If
                        Cleat = ThisJoint.CreateStraightBeam(ClassName, CleatSec, CleatRole, Pnt, Pnt1, CS3dSec)
                    Else

                        Cleat = ThisJoint.CreateStraightBeam(ClassName, CleatSec, CleatRole, Pnt1, Pnt, CS3dSec)
                    End If
                End If
                Cleat.Material = CleatAltMaterial
                Cleat.Coating = CleatAltCoating
                Cleat.Denotation = CleatAltName

                If CleatAltCommodity <> "" Then
                    Cleat.ItemNumber = CleatAltCommodity
                End If
                Cleat.Note = CleatAltOthers
                Cleat.MainPartPrefix = CleatPrefix
            End If

            ' As with the formed end, the cleat's reference axis is the web.
            Cleat.SetBeamRefAxis(eProfRefAxis.eProfRefAxis_Web)
            m_ResultObjects.Add(Cleat)
        End If

        ' Without a formed end the secondary is shortened by the side's setout rule. WPPntInn is
        ' where a line half the secondary width along the system Z axis meets the main member.
        ' PointOnFlange moves by the web gauge line along SecCs X, reversed at end 1.
        If WCPExist = False Then
            Dim FlangeVect As Vector3d = New Vector3d()
            FlangeVect.setFrom(SecCs.XAxis)
            FlangeVect.Normalize()
            If tempEnd = eBeamEnd.eBeamEnd_1 Then FlangeVect.Multiply(-1)
            Dim PointForPlaneInn As Point3d = New Point3d()
            Dim CS3dInnSec As CS3d = New CS3d()
            Dim CS3dInnSecVertVect As Vector3d = New Vector3d()
            Dim SecBeamH As Double

            SecBeamH = SecondaryMember.getProfType.getGeometricalData(eProfCommonData.eDataWidth)
            CS3dInnSec.setFrom(SecondaryMember.getSysCSEnd)
            CS3dInnSecVertVect.setFrom(CS3dInnSec.ZAxis)
            CS3dInnSecVertVect.Normalize()
            CS3dInnSecVertVect.Multiply(SecBeamH / 2)
            PointForPlaneInn.setFrom(GeometryHelpers.CrossSectionCentre(SecondaryMember, eBeamEnd.eBeamEnd_0))
            PointForPlaneInn.Add(CS3dInnSecVertVect)
            Dim LnInnEndP As Axis = New Axis(CS3dInnSec.XAxis, PointForPlaneInn)
            Dim WPPntInn As Point3d
            WPPntInn = New Point3d()
            LnInnEndP.IntersectWithBeam(MainMember, WPPntInn, 0, True, True)
            FlangeVect.Multiply(CleatMatch.CltGuageLineWeb)
            PointOnFlange.Add(FlangeVect)

            Dim TempPnt5 As Point3d = New Point3d()
            Dim PlanePntInn As plane
            PlanePntInn = New plane()

            ' CS3dSec is reloaded from the outer frame, so turns left on it by the cleat creation
            ' do not reach the shortening plane.
            CS3dSec = SecondaryMember.GetOuterCS(MainMember, tempEnd)
            TempPnt5.setFrom(WPPntInn)

            ThickShiftSec2.setFrom(CS3dSec.ZAxis)
            ThickShiftSec2.Normalize()
            ThickShiftSec2.Multiply(-1)

            If SEL = "ONE" Then
                SecShortPosString = SecEndSetout1
                SecShortClear = Clearance1
                OffsetSup = EndDistance1
            End If

            If SEL = "TWO" Then
                SecShortPosString = SecEndSetout2
                SecShortClear = Clearance2
                OffsetSup = EndDistance2
            End If

            ' The plane, normal to the outer Z axis, passes through a point set by the rule.
            ' "Enddiststd" uses PointOnFlange moved SecMemEndDist along +Z, and "EnddistNonStd"
            ' moves it by the side's EndDistance. "Clearance" uses WPPntInn moved the clearance
            ' along -Z, e.g. 10 for a clearance of 10. Any other value uses WPPntInn itself.
            If SecShortPosString = "Enddiststd" Then
                ThickShiftSec2.Multiply(-1)
                ThickShiftSec2.Multiply(CleatMatch.SecMemEndDist)
                PointOnFlange.Add(ThickShiftSec2)
                TempPnt5.setFrom(PointOnFlange)
            End If

            If SecShortPosString = "EnddistNonStd" Then
                ThickShiftSec2.Multiply(-1)
                ThickShiftSec2.Multiply(OffsetSup)
                PointOnFlange.Add(ThickShiftSec2)
                TempPnt5.setFrom(PointOnFlange)

            End If

            If SecShortPosString = "Clearance" Then
                ThickShiftSec2.Multiply(SecShortClear)
                TempPnt5.Add(ThickShiftSec2)
            End If
            PlanePntInn.CreateFromPointAndNormal(TempPnt5, CS3dSec.ZAxis)
            Dim SecBeamShort As BeamShortening
            SecBeamShort = SecondaryMember.addBeamShortening(tempEnd, PlanePntInn)
            m_ResultObjects.Add(SecBeamShort)

        End If

        ' Secondary bolts are made only when CleatMatch reports them; with UseRCR the tabs are
        ' welded instead.
        If CleatMatch.BoltExistOnSecondary = True Then
            If UseRCR = False Then
                ' Bolt inversion applies only without packing and adds a half turn about Z before
                ' the frame's quarter turns about Y and X.
                If BoltInvertSec1 = True And SEL = "ONE" And UseLHS = False Then CS3dBolt.RotateCSAroundZ(PI)
                If BoltInvertSec2 = True And SEL = "TWO" And UseLHS = False Then CS3dBolt.RotateCSAroundZ(PI)
                CS3dBolt.RotateCSAroundY(PI / 2)
                CS3dBolt.RotateCSAroundX(PI / 2)
                Dim BoltRoleSec As Role

                BoltRoleSec = ConstructionHelpers.ConstructRole(BoltModelRole, eClassType.eClsTypeBolt, False)
                EnableBoltAttributes(BoltRoleSec)

                Dim VectOnWeb1 As Vector3d
                VectOnWeb1 = New Vector3d()
                ' The group moves by the web gauge line and the gauge-line midpoint, e.g. 30 + (90
                ' - 30) / 2 = 60, with the midpoint negated when inverted. Both inner tests give
                ' the same vector.
                If (BoltInvertSec1 = True And SEL = "ONE" Or BoltInvertSec2 = True And SEL = "TWO") And UseLHS = False Then
                    If BoltInvertSec1 = True And SEL = "ONE" Then VectOnWeb1.Create(-CleatMatch.CltGuageLineWeb, -(CleatMatch.GaugeLineWeb1 + (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2), 0)
                    If BoltInvertSec2 = True And SEL = "TWO" Then VectOnWeb1.Create(-CleatMatch.CltGuageLineWeb, -(CleatMatch.GaugeLineWeb1 + (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2), 0)
                Else
                    VectOnWeb1.Create(-CleatMatch.CltGuageLineWeb, CleatMatch.GaugeLineWeb1 + (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2, 0)
                End If

                CS3dBolt.TranslateCS(VectOnWeb1)

                Dim BoltTypeSec As String
                ' Packed connections without a formed end use CSK bolts, others BoltType. A
                ' mirrored section and end 2 each add a half turn about Y, so the two cancel when
                ' both apply.
                If UseLHS = True And WCPExist = False Then BoltTypeSec = "CSK" Else BoltTypeSec = BoltType
                If SecondaryMember.CrossSectionMirrored = True Then CS3dBolt.RotateCSAroundY(PI)
                If tempEnd <> eBeamEnd.eBeamEnd_1 Then
                    CS3dBolt.RotateCSAroundY(PI)
                End If
                Dim Bolt As Bolt
                Bolt = ThisJoint.CreateBoltInfinitMid(BoltRoleSec, BoltGrade, BoltTypeSec, 0, ((CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1)), 1, 2, CleatMatch.BoltFlangeDia, CS3dBolt)
                Bolt.BoltSet = BoltAssembly
                Bolt.Coating = BoltCoating
                Bolt.AssemblyLocation = 0
                Bolt.BoltSet = BoltAssembly
                Bolt.SetHoleTolerance(2, True)
                ' The bolt passes through the secondary, then the pack made under the same UseLHS,
                ' formed-end, plate-name and ULT tests, then Cleat.
                Dim BoltArrayOnSecBm As AstObjectsArr
                BoltArrayOnSecBm = ThisJoint.CreateObjectsArray()
                BoltArrayOnSecBm.Add(SecondaryMember)
                If UseLHS = True And WCPExist = False And CleatMatch.PlateName <> "none" Then BoltArrayOnSecBm.Add(PPPlate2)
                If UseLHS = True And WCPExist = False And CleatMatch.PlateName = "none" And UseUB = False Then BoltArrayOnSecBm.Add(PlateOnNS)
                BoltArrayOnSecBm.Add(Cleat)
                Bolt.Connect(BoltArrayOnSecBm, 0)
                m_ResultObjects.Add(Bolt)
                ' Pack holes get a tolerance of the pack hole diameter minus the bolt diameter,
                ' e.g. 22 - 20 = 2, in place of the tolerance set above.
                If UseLHS = True And WCPExist = False And CleatMatch.PlateName <> "none" Then
                    Dim HoleDefn1 As BoltHoleDefinition

                    HoleDefn1 = ThisJoint.CreateBoltHoleParameter()
                    HoleDefn1.HoleTolerance = CleatMatch.PPHoledia - CleatMatch.BoltFlangeDia
                    Bolt.ChangeHole(PPPlate2, HoleDefn1)
                End If

                If UseLHS = True And WCPExist = False And CleatMatch.PlateName = "none" And UseUB = False Then
                    Dim HoleDefn3 As BoltHoleDefinition

                    HoleDefn3 = ThisJoint.CreateBoltHoleParameter()
                    HoleDefn3.HoleTolerance = HPlateHoleDia - CleatMatch.BoltFlangeDia
                    Bolt.ChangeHole(PlateOnNS, HoleDefn3)
                End If
            Else
                'RCR WELD ON SECONDARY TABS

                OtherObj.RotateCSAroundY(PI / 2)
                ' RCR tabs are welded instead of bolted. With the quarter turn about Y, this turn
                ' about X orients the weld frame. The frame then moves by the cleat height, the
                ' gauge-line midpoint and the web thickness.
                OtherObj.RotateCSAroundX(PI / 2)

                Dim TranslateTabOutsec As Vector3d = New Vector3d()
                Dim TabDist As Double
                TabDist = CleatMatch.SecMemThick
                ' TabDist is SecMemThick, negated for an unmirrored section and again at end 2.
                ' Example: 6 thick, unmirrored, end 1 gives -6, and unmirrored at end 2 gives +6.
                If SecondaryMember.CrossSectionMirrored = False Then TabDist = -TabDist
                If tempEnd <> eBeamEnd.eBeamEnd_1 Then TabDist = -TabDist
                TranslateTabOutsec.Create(-CleatMatch.CleatHeight, CleatMatch.GaugeLineWeb1 + (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2, TabDist)
                OtherObj.TranslateCS(TranslateTabOutsec)
                Dim tempPoint As Point3d
                tempPoint = New Point3d()
                tempPoint.setFrom(OtherObj.Origin)

                Dim RCRWeld As Role
                RCRWeld = ConstructionHelpers.ConstructRole("Weld", 801, True)
                Dim udWELD As Weld
                udWELD = ThisJoint.CreateWeld(RCRWeld, eWeldType.eC_TApp, 6, tempPoint, OtherObj)
                udWELD.AssemblyLocation = 1
                udWELD.ChangeSeamType(eWeldSeam.eUpperWeld, UW_WeldType, UW_SurfaceShape, UW_WeldPreparation, UW_Thickness, LW_DistFromUpper)
                udWELD.ChangeSeamType(eWeldSeam.eLowerWeld, LW_WeldType, LW_SurfaceShape, LW_WeldPreparation, LW_Thickness, LW_DistFromUpper)
                udWELD.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)

                Dim Weld2ArrayObj As AstObjectsArr
                Weld2ArrayObj = ThisJoint.CreateObjectsArray()
                Weld2ArrayObj.Add(SecondaryMember)
                Weld2ArrayObj.Add(Cleat)

                udWELD.Connect(Weld2ArrayObj, 1)
                m_ResultObjects.Add(udWELD)

            End If
        End If

        ' Side ONE stores its cleat in the shared BoltsArray. The TWO call adds the main member
        ' and its own cleat and bolts everything in the array, so side ONE must run first for its
        ' cleat to be in that bolt.
        If SEL = "ONE" Then
            If WCPExist = True Then BoltsArray.Add(Cleat1) Else BoltsArray.Add(Cleat)
        End If

        If SEL = "TWO" Then
            If CleatMatch.BoltExistOnMain = True Then
                ' The main-member bolt frame starts from the first rotated frame. It gets a
                ' quarter turn about Z, then a half turn about Y for each of: mirrored section,
                ' end 2 and outward forming.
                CS3dCleat.RotateCSAroundZ(PI / 2)

                If SecondaryMember.CrossSectionMirrored = True Then CS3dCleat.RotateCSAroundY(PI)
                If tempEnd <> eBeamEnd.eBeamEnd_1 Then CS3dCleat.RotateCSAroundY(PI)
                If AutoFormDirection = "AutoformOut" Then CS3dCleat.RotateCSAroundY(PI)
                Dim BoltRoleMain As Role
                Dim Bolt2 As Bolt
                BoltRoleMain = ConstructionHelpers.ConstructRole(BoltModelRole, eClassType.eClsTypeBolt, False)
                EnableBoltAttributes(BoltRoleMain)
                Dim VectOnWeb2 As Vector3d
                VectOnWeb2 = New Vector3d()
                Dim FixingBoltDistance As Double = 0
                ' When MoveSecon is set, MoveDist is added to the main-bolt offset.
                If Move = True Then If MoveSecon = True Then FixingBoltDistance = MoveDist

                If UseLHS = True And WCPExist = False Then VectOnWeb2.Create(CleatMatch.CltGuageLineFlang + CleatMatch.SecMemThick + PackThickness + (FixingBoltDistance), (-CleatMatch.GaugeLineWeb2 + ((CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2)), 0.0) Else VectOnWeb2.Create(CleatMatch.CltGuageLineFlang + CleatMatch.SecMemThick + (FixingBoltDistance), (-CleatMatch.GaugeLineWeb2 + ((CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2)), 0.0)
                CS3dCleat.TranslateCS(VectOnWeb2)
                ' Swapping sides moves the group by -2 times the gauge minus the thickness in X.
                ' Without pack or move, X = 50 + 6 = 56 becomes 56 - 106 = -50, the negated gauge.
                If SwapCleatSide = True Then
                    If HotRolledExist = True AndAlso StandardCleat = False Then ThickShiftSec2.Create(CleatMatch.CltGuageLineFlang * -2 - CleatMatch.SecMemThick, -OffsetCleat, 0.0) Else ThickShiftSec2.Create(CleatMatch.CltGuageLineFlang * -2 - CleatMatch.SecMemThick, 0, 0.0)
                    CS3dCleat.TranslateCS(ThickShiftSec2)
                End If

                ' The same three half turns about Y are applied again and cancel in orientation,
                ' leaving one half turn only when BoltInvertMain1 is False. The translation made
                ' in between keeps its effect.
                If BoltInvertMain1 = False Then CS3dCleat.RotateCSAroundY(PI)
                If SecondaryMember.CrossSectionMirrored = True Then CS3dCleat.RotateCSAroundY(PI)
                If tempEnd <> eBeamEnd.eBeamEnd_1 Then CS3dCleat.RotateCSAroundY(PI)
                If AutoFormDirection = "AutoformOut" Then CS3dCleat.RotateCSAroundY(PI)
                ' Bolt spacing follows the cleat layout: the gauge-line gap for standard or
                ' non-hot-rolled cleats, FixingBoltCentres otherwise.
                If StandardCleat = True OrElse HotRolledExist = False Then
                    Bolt2 = ThisJoint.CreateBoltInfinitMid(BoltRoleMain, BoltGrade, BoltType, 0, ((CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1)), 1, 2, CleatMatch.BoltFlangeDia, CS3dCleat)
                Else
                    Bolt2 = ThisJoint.CreateBoltInfinitMid(BoltRoleMain, BoltGrade, BoltType, 0, (FixingBoltCentres), 1, 2, CleatMatch.BoltFlangeDia, CS3dCleat)

                End If

                CS3dCleat.RotateCSAroundY(PI)
                Bolt2.BoltSet = BoltAssembly
                Bolt2.Coating = BoltCoating
                Bolt2.AssemblyLocation = 0
                Bolt2.BoltSet = BoltAssembly
                Bolt2.SetHoleTolerance(2, True)
                ' If side ONE ran first, BoltsArray now holds side ONE's cleat, the main member
                ' and this side's cleat, and the bolt connects all of them.
                BoltsArray.Add(MainMember)

                If WCPExist = True Then BoltsArray.Add(Cleat1) Else BoltsArray.Add(Cleat)

                Bolt2.Connect(BoltsArray, 0)
                m_ResultObjects.Add(Bolt2)
            End If

        End If
        CleatMatch.CltGuageLineWeb = CleatWebGuageSv
        CleatMatch.CltGuageLineFlang = CleatFlangGuageSv
        CleatMatch.EndDistTop = EndDistTP
        CleatMatch.EndDistBot = EndDistBP
    End Sub

    ''' <summary>
    ''' Cuts a Length x Width rectangle out of the beam at the end given, placed by the frame, and
    ''' adds the cut to the created objects.
    ''' </summary>
    Private Sub CreateContour(Beam As StraightBeam, Length As Double, Width As Double, ContourCS As CS3d, BeamEnd As eBeamEnd)
        ' CreatingObj passes the formed-end cut length, 6, 70 or 90, as Length and 25 as Width.
        m_ResultObjects.Add(Beam.addBeamContour(BeamEnd, Length, Width, ContourCS))
    End Sub

End Class

''' <summary>
''' Lays out the property pages: one labelled input a row. Each input is named after the joint
''' property it edits, and the host's Dialogs shows and stores that property by the name.
''' </summary>
Friend Module PageLayout

    ''' <summary>
    ''' The input's Name is its only link to the joint property, so it must match that property's
    ''' name exactly; the caption is only display text.
    ''' </summary>
    Friend Sub AddText(Page As UserControl, PropertyName As String, Caption As String)
        Place(Page, New TextBox With {.Name = PropertyName}, Caption)
    End Sub

    Friend Sub AddCheck(Page As UserControl, PropertyName As String, Caption As String)
        Place(Page, New CheckBox With {.Name = PropertyName}, Caption)
    End Sub

    ''' <summary>
    ''' DropDownList allows only the listed values, and these must be spelled exactly as CreatingObj
    ''' compares them, such as "Enddiststd" or "AutoformOut".
    ''' </summary>
    Friend Sub AddList(Page As UserControl, PropertyName As String, Caption As String, ParamArray Values() As String)
        Dim Input As New ComboBox With {.Name = PropertyName, .DropDownStyle = ComboBoxStyle.DropDownList}
        Input.Items.AddRange(Values)
        Place(Page, Input, Caption)
    End Sub

    ''' <summary>
    ''' Rows stack in call order. Each row adds two controls, a label and an input, so half the
    ''' control count is the row index. The third row sees 4 controls and sits at 12 + 2 * 28 = 68.
    ''' Any control added to the page by other means would shift later rows.
    ''' </summary>
    Private Sub Place(Page As UserControl, Input As Control, Caption As String)
        Dim Top As Integer = 12 + (Page.Controls.Count \ 2) * 28
        Page.Controls.Add(New Label With {.Text = Caption, .Left = 12, .Top = Top + 3, .Width = 190})
        Input.SetBounds(210, Top, 150, 22)
        Page.Controls.Add(Input)
        ' The page is resized on every call, so after the last row it ends 40 below that row's
        ' top.
        Page.Size = New Drawing.Size(380, Top + 40)
    End Sub

End Module

''' <summary>
''' Setout, countersunk, RCR and bolt-inversion settings, most of them read for the first secondary
''' member.
''' </summary>
Public Class SettingOut1DoublePage
    Inherits UserControl

    Public Sub New()
        AddList(Me, "SecEndSetout", "End setout", "Enddiststd", "EnddistNonStd", "Clearance")
        AddText(Me, "Clearance", "Clearance")
        AddText(Me, "EndDist", "End distance")
        AddCheck(Me, "UseCSKBoltSec", "Countersunk bolts")
        AddCheck(Me, "UseRCR", "RCR welded tabs")
        AddCheck(Me, "BoltInvertMain1", "Invert main bolts")
        AddCheck(Me, "BoltInvertSec1", "Invert secondary bolts")
    End Sub
End Class

''' <summary>
''' CreatingObj reads the setout, clearance, countersunk and secondary-bolt settings with suffix 2
''' when SEL is "TWO".
''' </summary>
Public Class SettingOut2DoublePage
    Inherits UserControl

    Public Sub New()
        AddList(Me, "SecEndSetout2", "End setout", "Enddiststd", "EnddistNonStd", "Clearance")
        AddText(Me, "Clearance2", "Clearance")
        AddText(Me, "EndDist2", "End distance")
        AddCheck(Me, "UseCSKBoltSec2", "Countersunk bolts")
        AddCheck(Me, "BoltInvertMain2", "Invert main bolts")
        AddCheck(Me, "BoltInvertSec2", "Invert secondary bolts")
    End Sub
End Class

''' <summary>
''' These size the rectangular pack plate that CreatingObj makes when the matched pack section is
''' "none" on a non-ULT member.
''' </summary>
Public Class PackerDoublePage
    Inherits UserControl

    Public Sub New()
        AddText(Me, "HPlateThickness", "Pack plate thickness")
        AddText(Me, "HPlateWidth", "Pack plate width")
        AddText(Me, "HPlateEndDistance", "Pack plate end distance")
        AddText(Me, "HPlateHoleDia", "Pack plate hole diameter")
    End Sub
End Class

Public Class AutoFormDoublePage
    Inherits UserControl

    Public Sub New()
        AddList(Me, "AutoFormDirection", "Formed end direction", "AutoformIn", "AutoformOut")
    End Sub
End Class

''' <summary>
''' Class, size, orientation and secondary back mark here serve the first secondary member; the
''' other settings serve both.
''' </summary>
Public Class DoubleCleatPage
    Inherits UserControl

    Public Sub New()
        AddCheck(Me, "StandardCleat", "Standard cleat")
        AddText(Me, "TrimmerCleatClass", "Cleat class")
        AddText(Me, "TrimmerCleatSize", "Cleat size")
        AddCheck(Me, "SwapCleatSide", "Swap cleat side")
        AddCheck(Me, "SwapCleatOrient", "Swap cleat orientation")
        AddText(Me, "FixingBoltCentres", "Fixing bolt centres")
        AddText(Me, "BackMarkMain", "Back mark on main")
        AddText(Me, "BackMarkSecondary", "Back mark on secondary")
        AddText(Me, "EdgeDistanceTop", "Edge distance top")
        AddText(Me, "EdgeDistanceBottom", "Edge distance bottom")
        AddText(Me, "OffsetCleat", "Cleat offset")
    End Sub
End Class

''' <summary>
''' Cleat class, size, orientation and back mark for the second secondary member, read when SEL is
''' "TWO".
''' </summary>
Public Class DoubleCleatPage2
    Inherits UserControl

    Public Sub New()
        AddText(Me, "TrimmerCleatClass2", "Cleat class")
        AddText(Me, "TrimmerCleatSize2", "Cleat size")
        AddCheck(Me, "SwapCleatOrient2", "Swap cleat orientation")
        AddText(Me, "BackMarkSecondary2", "Back mark on secondary")
    End Sub
End Class

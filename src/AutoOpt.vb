''' <summary>
''' Dialog that lets the user choose one element of MyArray(CurAElidx).AYagi and three letter
''' options, which the caller reads through the read-only properties after the dialog closes. Load
''' fills the element list; setting DiagType to 0 shrinks the form and hides the plane and side
''' groups.
''' </summary>
Public Class AutoOpt
    Public Property MyTitle() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    Private mydiagtype As Integer = 0   '0 not bending, 1- bending

    Public Property DiagType() As Integer
        Get
            Return mydiagtype
        End Get
        Set(ByVal value As Integer)
            mydiagtype = value
            ' Only 0 changes the layout; any other value just stores the type.
            Select Case mydiagtype
                Case 0 ' not segmented element
                    ' Cuts the height by PlaneGroup's bottom edge, trimming the form from that
                    ' group downward.
                    Me.Height -= (PlaneGroup.Top + PlaneGroup.Height)
                    PlaneGroup.Visible = False
                    SideGroup.Visible = False
            End Select
        End Set
    End Property

    Public ReadOnly Property Etype() As String
        Get
            Dim myres As String
            If ELenOpt.Checked Then
                myres = "L"
            Else
                myres = "S"
            End If
            Return myres
        End Get
    End Property

    Public ReadOnly Property ELnum() As Integer
        Get
            Dim myres As Integer
            ' With nothing selected, 0 is returned, the same as the first element.
            If ElemList.SelectedIndex < 0 Then
                myres = 0
            Else
                myres = ElemList.SelectedIndex
            End If
            Return myres
        End Get
    End Property

    Public ReadOnly Property Stype() As String
        Get
            Dim myres As String
            If LSideOpt.Checked Then
                myres = "L"
            Else
                myres = "A"
            End If
            Return myres
        End Get
    End Property

    Public ReadOnly Property EHtype() As String
        Get
            Dim myres As String
            If EPlaneOpt.Checked Then
                myres = "E"
            Else
                myres = "H"
            End If
            Return myres
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Setting DialogResult before Close lets the ShowDialog caller tell OK from Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub AutoOpt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Elements before the driven index get R with their 1-based position, the driven one
        ' "Drv.", later ones D with their distance from it. With Noel 5 and adrv 2, this gives R1,
        ' R2, Drv., D1, D2.
        Dim adrv As Integer = finddrv(MyArray(CurAElidx).AYagi)
        For i As Integer = 0 To MyArray(CurAElidx).AYagi.Noel - 1
            Select Case i - adrv
                Case Is < 0
                    ElemList.Items.Add("R" & Format(i + 1, "##"))
                Case 0
                    ElemList.Items.Add("Drv.")
                Case Is > 0
                    ElemList.Items.Add("D" & Format(i - adrv, "##"))
            End Select
        Next i
        ElemList.SelectedIndex() = 0
    End Sub
End Class

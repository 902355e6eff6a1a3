''' <summary>
''' Copies price records from a source code to a target code for one of three kinds chosen at
''' construction: 0 customer, 1 customer category, 2 vendor. The constructor sets iType, whose
''' setter attaches the matching selection lookups to both code boxes. The copy button validates the
''' two codes, dispatches on iType to one copy routine, and shows either a completion prompt or the
''' exception message. Each routine loads the prices of both codes and inserts under the target code
''' only items the target lacks, so existing target prices are not overwritten.
''' </summary>
Friend Class frmCopy

#Region "变量"
    Private _iType As Integer '0 客户 1客户分类 2供应商
    Private Property iType() As Integer
        Get
            Return _iType
        End Get
        Set(ByVal value As Integer)
            _iType = value
            ' The setter is where lookups are attached; a value outside 0 to 2 attaches none, and
            ' the copy button then runs no routine but still reports completion.
            Select Case value
                Case 0
                    ChooseForm.Base.CustomerVendor.addHandlers(txtCode1, ChooseForm.ShowWay.Select, False, True)
                    ChooseForm.Base.CustomerVendor.addHandlers(txtCode2, ChooseForm.ShowWay.Select, False, True)
                Case 1
                    ChooseForm.Base.GradeBase.addHandlers(txtCode1, ChooseForm.ShowWay.Select, Model.Constant.GradeBaseType.A02_客户分类, True)
                    ChooseForm.Base.GradeBase.addHandlers(txtCode2, ChooseForm.ShowWay.Select, Model.Constant.GradeBaseType.A02_客户分类, True)
                Case 2
                    ' Differs from case 0 only in the third argument, True here and False for
                    ' customers.
                    ChooseForm.Base.CustomerVendor.addHandlers(txtCode1, ChooseForm.ShowWay.Select, True, True)
                    ChooseForm.Base.CustomerVendor.addHandlers(txtCode2, ChooseForm.ShowWay.Select, True, True)
            End Select
        End Set
    End Property
#End Region

#Region "方法"

    Public Sub New(ByVal iType As Integer)
        InitializeComponent()
        ' Assigned after InitializeComponent so both code boxes exist when the setter wires them.
        Me.iType = iType
    End Sub

    Private Sub frmCopy_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Shows a prompt and returns False on the first failing rule: source empty, target empty, or
    ''' both codes equal.
    ''' </summary>
    Private Function CheckData() As Boolean
        If txtCode1.Text = "" Then
            Common.Debug.myMsg("[" & txtCode1.Caption & "]必填", "提示")
            Return False
        End If
        If txtCode2.Text = "" Then
            Common.Debug.myMsg("[" & txtCode2.Caption & "]必填", "提示")
            Return False
        End If
        If txtCode1.Text = txtCode2.Text Then
            Common.Debug.myMsg("[" & txtCode1.Caption & "]与[" & txtCode2.Caption & "]不能相同", "提示")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Example: if the source has prices for items X and Y and the target already has Y, only X is
    ''' inserted, with its customer code changed to cCode2 on the loaded object. The target's price
    ''' for Y is left as it is.
    ''' </summary>
    Private Sub CopyCus(ByVal cCode1 As String, ByVal cCode2 As String)
        Dim trader As New BLL.Base.CustomerVendor
        Dim prices1 As Model.Base.CustomerVendor.PriceInfoCollection
        Dim prices2 As Model.Base.CustomerVendor.PriceInfoCollection
        prices1 = trader.getCusPrices(cCode1)
        prices2 = trader.getCusPrices(cCode2)
        For Each p As Model.Base.CustomerVendor.PriceInfo In prices1
            If prices2.byInv(p.A16_cInvCode) Is Nothing Then
                p.A02_cCusCode = cCode2
                trader.InsertPriceInfo(p)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Works like CopyCus, but over category prices, and it rewrites A08_cCusCCode.
    ''' </summary>
    Private Sub CopyCusC(ByVal cCode1 As String, ByVal cCode2 As String)
        Dim trader As New BLL.Base.CustomerVendor
        Dim prices1 As Model.Base.CustomerVendor.PriceInfoCollection
        Dim prices2 As Model.Base.CustomerVendor.PriceInfoCollection
        prices1 = trader.getCusCPrices(cCode1)
        prices2 = trader.getCusCPrices(cCode2)
        For Each p As Model.Base.CustomerVendor.PriceInfo In prices1
            If prices2.byInv(p.A16_cInvCode) Is Nothing Then
                p.A08_cCusCCode = cCode2
                trader.InsertPriceInfo(p)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Works like CopyCus, but over vendor prices, and it rewrites A10_cVenCode.
    ''' </summary>
    Private Sub CopyVen(ByVal cCode1 As String, ByVal cCode2 As String)
        Dim trader As New BLL.Base.CustomerVendor
        Dim prices1 As Model.Base.CustomerVendor.PriceInfoCollection
        Dim prices2 As Model.Base.CustomerVendor.PriceInfoCollection
        prices1 = trader.getVenPrices(cCode1)
        prices2 = trader.getVenPrices(cCode2)
        For Each p As Model.Base.CustomerVendor.PriceInfo In prices1
            If prices2.byInv(p.A16_cInvCode) Is Nothing Then
                p.A10_cVenCode = cCode2
                trader.InsertPriceInfo(p)
            End If
        Next
    End Sub
#End Region

#Region "事件"
    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        ' A validation failure exits before the wait cursor is set.
        If Not CheckData() Then Exit Sub
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim cCode1 As String = txtCode1.Text
            Dim cCode2 As String = txtCode2.Text
            Select Case iType
                Case 0
                    CopyCus(cCode1, cCode2)
                Case 1
                    CopyCusC(cCode1, cCode2)
                Case 2
                    CopyVen(cCode1, cCode2)
            End Select
            ' Reached only if the copy routine threw nothing; any exception shows its message
            ' instead.
            Common.Debug.myMsg("执行完毕", "提示")
        Catch ex As Exception
            Common.Debug.myMsg(ex.Message, "提示")
        Finally
            ' Finally restores the cursor after both success and failure.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
#End Region

End Class

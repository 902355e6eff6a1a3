Namespace Control

    ''' <summary> 工具栏: 刷新, 退出和七个自定义按钮, 都先隐藏, 由窗体显示 </summary>
    Public Class MyToolStrip
        Inherits ToolStrip

        Public Enum ToolStripState
            None
            Free
            新增
        End Enum

        Public Property Checked As Boolean
        Public Property Closed As Boolean
        Public Property State As ToolStripState

        ''' <summary>
        ''' Every button starts hidden, and the strip shows none of them until a form sets Visible
        ''' to True.
        ''' </summary>
        Public ReadOnly TDefine1 As ToolStripButton = NewButton("TDefine1", "自定义1")
        Public ReadOnly TDefine2 As ToolStripButton = NewButton("TDefine2", "自定义2")
        Public ReadOnly TDefine3 As ToolStripButton = NewButton("TDefine3", "自定义3")
        Public ReadOnly TDefine4 As ToolStripButton = NewButton("TDefine4", "自定义4")
        Public ReadOnly TDefine5 As ToolStripButton = NewButton("TDefine5", "自定义5")
        Public ReadOnly TDefine6 As ToolStripButton = NewButton("TDefine6", "自定义6")
        Public ReadOnly TDefine7 As ToolStripButton = NewButton("TDefine7", "自定义7")
        Public ReadOnly T20_Refresh As ToolStripButton = NewButton("T20_Refresh", "刷新")
        Public ReadOnly T21_Exit As ToolStripButton = NewButton("T21_Exit", "退出")

        Public Sub New()
            ' VB runs field initializers right after MyBase.New, so all nine buttons exist by the
            ' time AddRange runs.
            MyBase.New()
            ' The strip shows the seven custom buttons first, then Refresh, then Exit.
            Items.AddRange(New ToolStripItem() {TDefine1, TDefine2, TDefine3, TDefine4, TDefine5, TDefine6, TDefine7, T20_Refresh, T21_Exit})
        End Sub

        Private Shared Function NewButton(ByVal name As String, ByVal text As String) As ToolStripButton
            ' Name lets a form find a button by key, for example Items("T20_Refresh"), as well as
            ' through the public fields.
            Return New ToolStripButton(text) With {.Name = name, .Visible = False}
        End Function

    End Class

End Namespace

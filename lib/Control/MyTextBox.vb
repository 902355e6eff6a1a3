Namespace Control

    Public Enum TextBoxType
        [Default]
    End Enum

    ''' <summary> 带标题的文本框 </summary>
    Public Class MyTextBox
        Inherits UserControl

        Private ReadOnly lblCaption As New Label With {.AutoSize = True, .Dock = DockStyle.Left, .TextAlign = ContentAlignment.MiddleLeft}
        ''' <summary>
        ''' Box is Friend so that Chooser.Attach can hook the inner TextBox's mouse and key events,
        ''' since clicks and keys land on it, not on the user control.
        ''' </summary>
        Friend ReadOnly Box As New TextBox With {.Dock = DockStyle.Fill}

        Public Sub New()
            ' Docking runs from the last-added control back, so lblCaption takes the left strip
            ' first and Box fills the rest. Adding them the other way round would let Box cover
            ' the label.
            Controls.Add(Box)
            Controls.Add(lblCaption)
        End Sub

        Public Property Caption As String
            Get
                Return lblCaption.Text
            End Get
            Set(ByVal value As String)
                lblCaption.Text = value
            End Set
        End Property

        Public Property CaptionColor As Color
            Get
                Return lblCaption.ForeColor
            End Get
            Set(ByVal value As Color)
                lblCaption.ForeColor = value
            End Set
        End Property

        ''' <summary>
        ''' Shadows hides the user control's own BorderStyle and sets the inner box's border
        ''' instead. A reference typed as UserControl still reaches the base property.
        ''' </summary>
        Public Shadows Property BorderStyle As BorderStyle
            Get
                Return Box.BorderStyle
            End Get
            Set(ByVal value As BorderStyle)
                Box.BorderStyle = value
            End Set
        End Property

        Public Property PasswordChar As Char
            Get
                Return Box.PasswordChar
            End Get
            Set(ByVal value As Char)
                Box.PasswordChar = value
            End Set
        End Property

        Public Property SelectionStart As Integer
            Get
                Return Box.SelectionStart
            End Get
            Set(ByVal value As Integer)
                Box.SelectionStart = value
            End Set
        End Property

        ''' <summary>
        ''' Text reads and writes the inner box, so a code a chooser puts in lands in Box.
        ''' </summary>
        Public Overrides Property Text As String
            Get
                Return Box.Text
            End Get
            Set(ByVal value As String)
                Box.Text = value
            End Set
        End Property

        Public Property TextBoxType As TextBoxType
        ''' <summary>
        ''' Value is kept separately from Text; setting one does not change the other.
        ''' </summary>
        Public Property Value As Object

    End Class

End Namespace

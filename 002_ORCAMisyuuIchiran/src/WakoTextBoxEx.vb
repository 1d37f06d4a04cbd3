Option Strict On

Imports System.ComponentModel

Namespace WakoTextBoxEx

    ''' <summary>
    ''' フォーカスの有無で背景色を切り替えるTextBox（LanmeRen.RalroNorのTextBox版）
    ''' </summary>
    <ToolboxBitmap(GetType(TextBox))> _
    Public Class WakoTextBoxEx
        Inherits System.Windows.Forms.TextBox

#Region "プロパティ"

        ''' <summary>
        ''' Neither color is applied at construction: the box keeps TextBox's own BackColor until
        ''' the first Enter or Leave, or until OutBackColor is set while unfocused.
        ''' </summary>
        Private m_OnBackColor As Color = Color.LemonChiffon
        Private m_OffBackColor As Color = Color.White

        <Category("背景色の指定"), Description("フォーカスを取得した時の背景色を取得または設定します。")> _
        Public Property OnBackColor() As System.Drawing.Color
            Get
                Return m_OnBackColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                m_OnBackColor = Value
                ' Applied at once only while the box has focus; otherwise the next Enter applies it.
                If Me.Focused Then Me.BackColor = m_OnBackColor
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes m_OffBackColor; the property and the field have different names but
        ''' both hold the unfocused color.
        ''' </summary>
        <Category("背景色の指定"), Description("フォーカスを喪失した時の背景色を取得または設定します。")> _
        Public Property OutBackColor() As System.Drawing.Color
            Get
                Return m_OffBackColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                m_OffBackColor = Value
                ' Mirrors OnBackColor: a value set while the box has focus shows only at the next
                ' Leave.
                If Not Me.Focused Then Me.BackColor = m_OffBackColor
            End Set
        End Property
#End Region

        Private Sub WakoTextBoxEx_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
            Me.BackColor = m_OnBackColor
        End Sub

        ''' <summary>
        ''' Enter and Leave overwrite BackColor each time, so a color assigned to BackColor directly
        ''' lasts only until the next focus change.
        ''' </summary>
        Private Sub WakoTextBoxEx_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
            Me.BackColor = m_OffBackColor
        End Sub
    End Class
End Namespace

' A ComboBox that shows one stored background color while it holds focus and another once focus
' leaves, with the Enter and Leave handlers switching between the two fields the properties set.
Option Strict On

Imports System.Windows.Forms
Imports System.ComponentModel

<ToolboxBitmap(GetType(ComboBox))> _
Public Class RalroNor
    Inherits System.Windows.Forms.ComboBox

#Region "プロパティ"

    ''' <summary>
    ''' These defaults reach BackColor only through a focus event or a property set, so until then
    ''' the control keeps its own BackColor.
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
            If Me.ContainsFocus Then Me.BackColor = m_OnBackColor
        End Set
    End Property

    <Category("背景色の指定"), Description("フォーカスを喪失した時の背景色を取得または設定します。")> _
    Public Property OutBackColor() As System.Drawing.Color
        Get
            Return m_OffBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_OffBackColor = Value
            ' Applied at once regardless of focus, so if set while the box is focused, the off
            ' color shows until the next Enter.
            Me.BackColor = m_OffBackColor
        End Set
    End Property
#End Region


    Private Sub RalroNor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        ' Besides the setters, these two handlers are the only code that changes BackColor.
        Me.BackColor = m_OnBackColor
    End Sub

    Private Sub RalroNor_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Me.BackColor = m_OffBackColor
    End Sub
End Class

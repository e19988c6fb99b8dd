' Stand-ins for two third-party WinForms control libraries that no package serves: MyXPButton (a
' styled button) and ExtendedDotNET's gradient panel. They keep the properties the designer sets
' and draw with the plain WinForms button and panel.

Namespace MyXPButton

    Public Class emunType
        Public Enum BtnShape
            Rectangle
        End Enum

        Public Enum XPStyle
            FullColor
            Flat
            Popup
        End Enum
    End Class

    Public Class MyXPButton
        Inherits Button

        Private _btnStyle As emunType.XPStyle

        Public Property AdjustImageLocation As Point
        Public Property BtnShape As emunType.BtnShape
        Public Property ButtonColorA As Color
        Public Property ButtonColorB As Color

        ''' <summary>
        ''' Flat and Popup map to the button's own flat styles; FullColor keeps the standard look.
        ''' </summary>
        Public Property BtnStyle As emunType.XPStyle
            Get
                Return _btnStyle
            End Get
            Set(ByVal value As emunType.XPStyle)
                _btnStyle = value
                Select Case value
                    Case emunType.XPStyle.Flat
                        FlatStyle = FlatStyle.Flat
                    Case emunType.XPStyle.Popup
                        FlatStyle = FlatStyle.Popup
                    Case Else
                        FlatStyle = FlatStyle.Standard
                End Select
            End Set
        End Property
    End Class

End Namespace

Namespace ExtendedDotNET.Controls

    Public Enum BorderStyle
        External
    End Enum

    Namespace Panels

        ''' <summary>
        ''' A panel filled with a gradient from GradientStart to GradientEnd, with an optional border.
        ''' </summary>
        Public Class Panel
            Inherits System.Windows.Forms.Panel

            Public Property Border As Boolean
            Public Property BorderColor As Color
            Public Property BorderWidth As Integer
            Public Property Caption As Boolean
            Public Property CaptionBeginColor As Color
            Public Property CaptionEndColor As Color
            Public Property CaptionGradientDirection As Drawing2D.LinearGradientMode
            Public Property CaptionHeight As Integer
            Public Property CaptionText As String
            Public Property CaptionTextAlignment As StringAlignment
            Public Property CaptionTextColor As Color
            Public Property GradientDirection As Drawing2D.LinearGradientMode
            Public Property GradientEnd As Color
            Public Property GradientStart As Color
            Public Property IconVisible As Boolean
            Public Property PanelIcon As Image
            Public Property Style As BorderStyle
            Public Property TextAntialias As Boolean

            Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
                If ClientRectangle.Width = 0 OrElse ClientRectangle.Height = 0 Then
                    Return
                End If
                Using brush As New Drawing2D.LinearGradientBrush(ClientRectangle, GradientStart, GradientEnd, GradientDirection)
                    e.Graphics.FillRectangle(brush, ClientRectangle)
                End Using
                If Border AndAlso BorderWidth > 0 Then
                    Using pen As New Pen(BorderColor, BorderWidth)
                        e.Graphics.DrawRectangle(pen, 0, 0, Width - BorderWidth, Height - BorderWidth)
                    End Using
                End If
            End Sub
        End Class

    End Namespace

End Namespace

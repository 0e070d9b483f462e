' Stand-in for the DotNetBar library (plain WinForms controls), written for CaltaTor.
' LabelX is a plain Label; TextAlignment is mapped onto Label.TextAlign.

Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    Public Class LabelX
        Inherits Label

        ''' <summary>Background settings (CornerType); stored only.</summary>
        Public ReadOnly Property BackgroundStyle As New ElementStyle()

        ''' <summary>Horizontal text alignment: Near = left, Center, Far = right (vertically centred).</summary>
        Public Property TextAlignment As StringAlignment
            Get
                Select Case TextAlign
                    Case ContentAlignment.MiddleCenter, ContentAlignment.TopCenter, ContentAlignment.BottomCenter
                        Return StringAlignment.Center
                    Case ContentAlignment.MiddleRight, ContentAlignment.TopRight, ContentAlignment.BottomRight
                        Return StringAlignment.Far
                    Case Else
                        Return StringAlignment.Near
                End Select
            End Get
            Set(value As StringAlignment)
                Select Case value
                    Case StringAlignment.Center : TextAlign = ContentAlignment.MiddleCenter
                    Case StringAlignment.Far : TextAlign = ContentAlignment.MiddleRight
                    Case Else : TextAlign = ContentAlignment.MiddleLeft
                End Select
            End Set
        End Property
    End Class

End Namespace

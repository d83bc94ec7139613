Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

Namespace Global.ChromShared

    Public Module PrintHelper

        ''' <summary>
        ''' Prints an image of the window on the default printer, on one page, scaled down to fit
        ''' within the margins when it is larger.
        ''' </summary>
        Public Sub PrintWindow(ByVal hWnd As Integer)
            Dim oImage As Bitmap = General.WindowImage(hWnd)

            If oImage Is Nothing Then Exit Sub
            Using oDoc As New PrintDocument
                oDoc.DocumentName = "Chromatography Report"
                oDoc.PrintController = New StandardPrintController
                AddHandler oDoc.PrintPage, _
                    Sub(sender As Object, e As PrintPageEventArgs)
                        Dim dScale As Double = Math.Min(1, Math.Min(e.MarginBounds.Width / oImage.Width, _
                                                                    e.MarginBounds.Height / oImage.Height))
                        e.Graphics.DrawImage(oImage, e.MarginBounds.Left, e.MarginBounds.Top, _
                                             CInt(oImage.Width * dScale), CInt(oImage.Height * dScale))
                        e.HasMorePages = False
                    End Sub
                oDoc.Print()
            End Using
            oImage.Dispose()
        End Sub

    End Module

End Namespace

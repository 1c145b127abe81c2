' Stand-in for Microsoft.VisualBasic.PowerPacks.Printing.PrintForm, which is not to be had here.
' Only what frmPlotTrans and frmGPPC use: it prints an image of Form through a PrintDocument.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.PowerPacks.Printing

    ''' <summary>Prints an image of a form on a printer.</summary>
    Public Class PrintForm
        Inherits Component

        Private mSettings As New PrinterSettings()
        Private mImage As Bitmap

        ''' <summary>Makes a PrintForm owned by the given container (may be Nothing).</summary>
        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>The name of the print job.</summary>
        Public Property DocumentName As String = "document"

        ''' <summary>The form whose image is printed.</summary>
        Public Property Form As Form

        ''' <summary>Printer, file or preview; PrintToPreview prints as PrintToPrinter here.</summary>
        Public Property PrintAction As PrintAction = PrintAction.PrintToPrinter

        ''' <summary>The file printed to when PrintAction is PrintToFile.</summary>
        Public Property PrintFileName As String

        ''' <summary>The printer and its settings. Nothing keeps the current settings.</summary>
        Public Property PrinterSettings As PrinterSettings
            Get
                Return mSettings
            End Get
            Set(ByVal value As PrinterSettings)
                If value IsNot Nothing Then mSettings = value
            End Set
        End Property

        ''' <summary>Prints an image of Form's client area on one page.</summary>
        Public Sub Print()
            If Form Is Nothing Then Exit Sub
            mImage = TakeImage(Form)
            Try
                Using doc As New PrintDocument()
                    doc.DocumentName = DocumentName
                    If PrintAction = PrintAction.PrintToFile AndAlso Not String.IsNullOrEmpty(PrintFileName) Then
                        mSettings.PrintToFile = True
                        mSettings.PrintFileName = PrintFileName
                    End If
                    doc.PrinterSettings = mSettings
                    doc.DefaultPageSettings = CType(mSettings.DefaultPageSettings.Clone(), PageSettings)
                    AddHandler doc.PrintPage, AddressOf PrintPage
                    doc.Print()
                End Using
            Finally
                mImage.Dispose()
                mImage = Nothing
            End Try
        End Sub

        ' Copies the form's client area from the screen when it shows there, so that its controls
        ' and whatever it has drawn come too; otherwise asks the form to draw itself.
        Private Shared Function TakeImage(ByVal frm As Form) As Bitmap
            frm.Refresh()
            Dim r As Rectangle = frm.ClientRectangle
            Dim bmp As New Bitmap(Math.Max(1, r.Width), Math.Max(1, r.Height))
            Try
                If Not frm.Visible OrElse frm.WindowState = FormWindowState.Minimized Then
                    Throw New InvalidOperationException("The form is not on the screen.")
                End If
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.CopyFromScreen(frm.PointToScreen(Point.Empty), Point.Empty, bmp.Size)
                End Using
            Catch
                frm.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
            End Try
            Return bmp
        End Function

        ' Draws the image at the top left of the page's margins, shrunk to fit if it is too big.
        Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            Dim r As Rectangle = e.MarginBounds
            Dim scale As Double = Math.Min(1.0, Math.Min(r.Width / mImage.Width, r.Height / mImage.Height))
            e.Graphics.DrawImage(mImage, r.Left, r.Top, CInt(mImage.Width * scale), CInt(mImage.Height * scale))
            e.HasMorePages = False
        End Sub
    End Class

End Namespace

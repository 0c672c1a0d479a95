' Stand-in for the VB6 Printer of Visual Basic PowerPacks (not served by any registry): the lines are printed with System.Drawing.Printing.
Imports System.Drawing
Imports System.Drawing.Printing
Namespace Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
''' <summary>
''' Collects the lines given to Print and sends them to the default printer as one document at
''' EndDoc, in the font set by FontName/FontBold (and page breaks where a page fills).
''' </summary>
Public Class Printer
    Public Property DocumentName As String = "document"
    Public Property FontName As String = "Courier New"
    Public Property FontBold As Boolean
    Public Property FontSize As Single = 10
    Private ReadOnly Linhas As New List(Of String)

    ''' <summary>
    ''' One line with the values side by side; with no value, an empty line.
    ''' </summary>
    Public Sub Print(ByVal ParamArray Valores() As Object)
        Linhas.Add(If(Valores Is Nothing, "", String.Join(" ", Valores.Select(Function(v) If(v Is Nothing, "", CStr(v))))))
    End Sub

    Public Sub EndDoc()
        If Linhas.Count = 0 Then Exit Sub
        Dim Proxima As Integer = 0
        Using Fonte As New Font(FontName, FontSize, If(FontBold, FontStyle.Bold, FontStyle.Regular)), Documento As New PrintDocument
            Documento.DocumentName = DocumentName
            AddHandler Documento.PrintPage,
                Sub(sender As Object, e As PrintPageEventArgs)
                    Dim y As Single = e.MarginBounds.Top
                    Dim Altura As Single = Fonte.GetHeight(e.Graphics)
                    While Proxima < Linhas.Count AndAlso y + Altura <= e.MarginBounds.Bottom
                        e.Graphics.DrawString(Linhas(Proxima), Fonte, Brushes.Black, e.MarginBounds.Left, y)
                        y += Altura
                        Proxima += 1
                    End While
                    e.HasMorePages = Proxima < Linhas.Count
                End Sub
            Documento.Print()
        End Using
        Linhas.Clear()
    End Sub
End Class
End Namespace

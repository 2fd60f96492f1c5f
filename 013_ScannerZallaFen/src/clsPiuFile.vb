' Merges several image files into one multi-page TIFF. Callers add source paths with AggiungiFile
' and set the output path with PrendiNomeFileSalvare before calling CreaUnicoTiff. That method
' saves the first image as page one, appends each later image as a page, flushes after the last,
' and reports errors in a message box.
Imports System.Drawing
Imports System.Drawing.Imaging

Public Class clsPiuFile
    Private _tiffImage As System.Drawing.Image
    ''' <summary>
    ''' Source paths in page order.
    ''' </summary>
    Private sa As New Collection
    Private NomeFileM As String
    Public Sub AggiungiFile(NomeFile As String)
        sa.Add(NomeFile)
    End Sub
    Public Sub PrendiNomeFileSalvare(NomeFile As String)
        NomeFileM = NomeFile
    End Sub
    Public Sub CreaUnicoTiff()
        Dim Codificatori() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders
        Dim Ci As ImageCodecInfo = Nothing
        For Each cod As ImageCodecInfo In Codificatori
            ' If several encoders match, the last one is kept.
            If cod.MimeType = "image/tiff" Then
                Ci = cod
            End If
        Next cod

        Dim enc As Encoder = Encoder.SaveFlag
        Dim ep As EncoderParameters = New EncoderParameters(1)
        ' MultiFrame on the first save lets later SaveAdd calls append pages to the same file.
        ep.Param(0) = New EncoderParameter(enc, EncoderValue.MultiFrame)

        Dim pages As Bitmap = Nothing
        Dim frame As Integer = 0
        Dim s As String
        For Each s In sa
            If frame = 0 Then
                Try
                    pages = CType(Image.FromFile(s), Bitmap)
                Catch ex As Exception
                    MsgBox(ex.Message, vbInformation, "Controllo:")
                    ' Without the first page there is no bitmap to append to, so the whole build
                    ' stops.
                    Exit Sub
                End Try
                Try
                    pages.Save(NomeFileM, Ci, ep)
                Catch ex As Exception
                    MsgBox(ex.Message, vbInformation, "Controllo:")
                End Try
            Else
                Try
                    ep.Param(0) = New EncoderParameter(enc, EncoderValue.FrameDimensionPage)
                    Using PaginaAggiunta As Bitmap = CType(Image.FromFile(s), Bitmap)
                        pages.SaveAdd(PaginaAggiunta, ep)
                    End Using
                Catch ex As Exception
                    MsgBox(ex.Message, vbInformation, "Controllo:")
                End Try
            End If
            ' With three files, frame 2 is the last, so the file is flushed after the third page.
            If frame = sa.Count - 1 Then
                ep.Param(0) = New EncoderParameter(enc, EncoderValue.Flush)
                Try
                    pages.SaveAdd(ep)
                Catch ex As Exception
                    MsgBox(ex.Message, vbInformation, "Controllo:")
                End Try
            End If
            frame += 1
        Next s
        ' Disposing releases the first source image, which Image.FromFile keeps locked.
        If pages IsNot Nothing Then
            pages.Dispose()
        End If
    End Sub


End Class

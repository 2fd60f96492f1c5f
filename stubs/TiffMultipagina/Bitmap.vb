Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

' Stands in, for clsPiuFile, for System.Drawing.Bitmap's multi-page TIFF save (Save with EncoderValue.MultiFrame,
' then SaveAdd for each further page and for Flush): Mono's libgdiplus answers SaveAdd with NotImplemented.
' clsPiuFile's "Bitmap" binds to this class (the project's namespace comes before its Imports); the pages are kept
' and, on Flush, written as one uncompressed RGB TIFF, one image file directory per page.
Public Class Bitmap
    Implements IDisposable
    Private Immagine As Global.System.Drawing.Bitmap
    Private NomeFile As String
    Private ReadOnly Pagine As New List(Of Global.System.Drawing.Bitmap)

    Public Shared Narrowing Operator CType(Origine As Global.System.Drawing.Image) As Bitmap
        Return New Bitmap With {.Immagine = If(TryCast(Origine, Global.System.Drawing.Bitmap), New Global.System.Drawing.Bitmap(Origine))}
    End Operator

    Public Sub Save(Percorso As String, Codificatore As ImageCodecInfo, Parametri As EncoderParameters)
        NomeFile = Percorso
        Pagine.Add(Immagine)
    End Sub

    Public Sub SaveAdd(Pagina As Bitmap, Parametri As EncoderParameters)
        Pagine.Add(New Global.System.Drawing.Bitmap(Pagina.Immagine))
    End Sub

    ' Flush: the file is written.
    Public Sub SaveAdd(Parametri As EncoderParameters)
        Using F As New BinaryWriter(File.Create(NomeFile))
            F.Write(New Byte() {&H49, &H49, 42, 0, 0, 0, 0, 0})
            Dim Legame As Long = 4
            For Each P In Pagine
                Dim Righe = P.LockBits(New Rectangle(0, 0, P.Width, P.Height), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
                Dim Dati(Righe.Stride * P.Height - 1) As Byte
                Marshal.Copy(Righe.Scan0, Dati, 0, Dati.Length)
                P.UnlockBits(Righe)
                ' GDI+ rows are BGR and padded to Stride; TIFF rows are RGB and packed.
                Dim Rgb(P.Width * 3 * P.Height - 1) As Byte
                For Y = 0 To P.Height - 1
                    For X = 0 To P.Width - 1
                        Dim I = Y * Righe.Stride + X * 3, J = (Y * P.Width + X) * 3
                        Rgb(J) = Dati(I + 2) : Rgb(J + 1) = Dati(I + 1) : Rgb(J + 2) = Dati(I)
                    Next
                Next
                Dim Inizio As Long = F.BaseStream.Position
                F.Write(Rgb)
                Dim Bit As Long = F.BaseStream.Position
                F.Write(New UShort() {8, 8, 8}.SelectMany(Function(V) BitConverter.GetBytes(V)).ToArray())
                Dim Indice As Long = F.BaseStream.Position
                F.BaseStream.Position = Legame
                F.Write(CUInt(Indice))
                F.BaseStream.Position = Indice
                ' (tag, type 3 = SHORT / 4 = LONG, count, value or offset)
                Dim Voci = {({256, 4, 1, P.Width}), ({257, 4, 1, P.Height}), ({258, 3, 3, CInt(Bit)}), ({259, 3, 1, 1}), ({262, 3, 1, 2}),
                            ({273, 4, 1, CInt(Inizio)}), ({277, 3, 1, 3}), ({278, 4, 1, P.Height}), ({279, 4, 1, Rgb.Length}), ({284, 3, 1, 1})}
                F.Write(CUShort(Voci.Length))
                For Each V In Voci
                    F.Write(CUShort(V(0))) : F.Write(CUShort(V(1))) : F.Write(CUInt(V(2)))
                    If V(1) = 3 AndAlso V(2) = 1 Then F.Write(CUShort(V(3))) : F.Write(CUShort(0)) Else F.Write(CUInt(V(3)))
                Next
                Legame = F.BaseStream.Position
                F.Write(0UI)
            Next
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Immagine.Dispose()
    End Sub
End Class

' Fills a ListView with file entries and gives each one an icon fetched from the Windows shell
' through SHGetFileInfo. The GetFileIcons overloads either list the files of a folder or use the
' items already in the view. GetUniqueFileTypes then reduces the items to one FileTypes entry per
' extension, plus one entry for each .exe, .ico or .lnk file. Each entry adds one image to every
' ImageList in the same order, and ShowAllIcons maps each item back to its entry's image index.
' FileTypes is the shared state: slot 0 stays empty, so entry n uses image n-1. Exceptions are
' swallowed throughout, leaving items without icons instead of failing.
Imports System.IO
Imports System.Runtime.InteropServices

Public Class FileIcons
  ''' <summary>
  ''' Rebuilt by GetUniqueFileTypes on each call, then read by the loading loops and by
  ''' FileTypeImageIndex.
  ''' </summary>
  Private FileTypes() As typFileType
  Private Const SHGFI_ICON As Integer = &H100
  Private Const SHGFI_SMALLICON As Integer = &H1
  ''' <summary>
  ''' This value is zero, so a large-icon request passes only SHGFI_ICON.
  ''' </summary>
  Private Const SHGFI_LARGEICON As Integer = &H0

  Private Enum ItemType
    ' We only have 2 types, because we control the selection of icons.
    Directory = 1
    File = 2
  End Enum

  ''' <summary>
  ''' The layout mirrors the native SHFILEINFO, so Marshal.SizeOf gives the size shell32 expects;
  ''' the 260 and 80 character buffers must keep these sizes.
  ''' </summary>
  Private Structure SHFileInfo
    Dim hIcon As IntPtr                   '  : icon 
    Dim iIcon As Int32
    Dim dwAttributes As Integer           '  : SFGAO_ flags 
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
    Dim szDisplayName As String          '  : display name (or path) 
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)>
    Dim szTypeName As String              '  : type name 
  End Structure

  Public Enum IconSize
    Large = 1
    Small = 2
  End Enum

  ''' <summary>
  ''' Auto selects the ANSI or Unicode entry point, and the ByValTStr fields follow the same
  ''' character set.
  ''' </summary>
  Private Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String,
                 ByVal dwFileAttributes As Integer,
                 ByRef psfi As SHFileInfo,
                 ByVal cbFileInfo As Integer,
                 ByVal uFlags As Integer) As IntPtr

  Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

  Private Structure typFileType
    Dim Ext As String
    Dim Filename As String
    Dim ImageIndex As Integer
  End Structure

  ''' <summary>
  ''' Returns Nothing when GetIcon throws, because the exception is swallowed here.
  ''' </summary>
  Public Function GetFileIcon(Filename As String,
                              ISize As IconSize) As Drawing.Icon
    Try
      GetFileIcon = GetIcon(Filename, ISize)
    Catch ex As Exception
    End Try
  End Function

  ''' <summary>
  ''' Builds and assigns only the image list for the requested size. Items are appended, so any
  ''' items already in the view are included too.
  ''' </summary>
  Public Sub GetFileIcons(strPath As String,
                          ByRef lvwFiles As ListView,
                          ISize As IconSize)
    Try
      Dim imlIcons As New ImageList
      Dim strFileName As String
      Dim itmX As ListViewItem
      Dim i As Integer
      Dim lngX As Long
      Dim typeLast As String
      ' This list box is not sorted, so GetUniqueFileTypes sees the items in view order.
      Dim lstTypes As New ListBox

      If ISize = IconSize.Small Then
        imlIcons.ImageSize = New Size(16, 16)
        imlIcons.ColorDepth = ColorDepth.Depth32Bit
      ElseIf ISize = IconSize.Large Then
        imlIcons.ImageSize = New Size(32, 32)
        imlIcons.ColorDepth = ColorDepth.Depth32Bit
      End If

      For Each strFileName In Directory.GetFiles(strPath)
        itmX = lvwFiles.Items.Add(Path.GetFileName(strFileName))
        itmX.Tag = strFileName
      Next

      GetUniqueFileTypes(lvwFiles, lstTypes)

      i = UBound(FileTypes)
      ' A UBound of 0 means there are no items, so the view's image lists are left untouched.
      If i = 0 Then Exit Sub

      For lngX = 1 To i
        With FileTypes(lngX)
          typeLast = .Filename
        End With
        AddIcon(imlIcons, GetIcon(typeLast, ISize))
        ' AddIcon always adds exactly one image, so entry lngX lands at image lngX-1. For example,
        ' a.txt, b.txt and c.exe give entry 1 (.exe) at image 0 and entry 2 (.txt) at image 1.
        FileTypes(lngX).ImageIndex = lngX - 1
      Next

      ShowAllIcons(lvwFiles, imlIcons, ISize)

    Catch ex As Exception
    End Try

  End Sub

  Public Sub GetFileIcons(strPath As String,
                          ByRef lvwFiles As ListView)
    Try
      Dim imlSmall As New ImageList
      Dim imlLarge As New ImageList
      Dim strFileName As String
      Dim itmX As ListViewItem
      Dim i As Integer
      Dim lngX As Long
      Dim typeLast As String
      Dim lstTypes As New ListBox
      ' Sorting puts items with the same extension next to each other, which GetUniqueFileTypes
      ' relies on to collapse them into one entry.
      lstTypes.Sorted = True

      imlSmall.ImageSize = New Size(16, 16)
      imlLarge.ImageSize = New Size(32, 32)
      imlSmall.ColorDepth = ColorDepth.Depth32Bit
      imlLarge.ColorDepth = ColorDepth.Depth32Bit

      For Each strFileName In Directory.GetFiles(strPath)
        itmX = lvwFiles.Items.Add(Path.GetFileName(strFileName))
        itmX.Tag = strFileName
      Next

      GetUniqueFileTypes(lvwFiles, lstTypes)

      i = UBound(FileTypes)
      If i = 0 Then Exit Sub

      For lngX = 1 To i
        With FileTypes(lngX)
          typeLast = .Filename
        End With
        AddIcon(imlSmall, GetIcon(typeLast, IconSize.Small))
        AddIcon(imlLarge, GetIcon(typeLast, IconSize.Large))
        ' Each entry adds one image to both lists, so the same index is valid in small and large
        ' views.
        FileTypes(lngX).ImageIndex = lngX - 1
      Next

      ShowAllIcons(lvwFiles, imlSmall, imlLarge)

    Catch ex As Exception
    End Try

  End Sub

  ''' <summary>
  ''' Works on the items already in the view. Text must hold the file name and Tag the full path, as
  ''' the other overloads set them.
  ''' </summary>
  Public Sub GetFileIcons(ByRef lvwFiles As ListView)
    Try
      Dim imlSmall As New ImageList
      Dim imlLarge As New ImageList
      Dim i As Integer
      Dim lngX As Long
      Dim typeLast As String
      Dim lstTypes As New ListBox
      lstTypes.Sorted = True

      imlSmall.ImageSize = New Size(16, 16)
      imlLarge.ImageSize = New Size(32, 32)
      imlSmall.ColorDepth = ColorDepth.Depth32Bit
      imlLarge.ColorDepth = ColorDepth.Depth32Bit

      GetUniqueFileTypes(lvwFiles, lstTypes)

      i = UBound(FileTypes)
      If i = 0 Then Exit Sub

      For lngX = 1 To i
        With FileTypes(lngX)
          typeLast = .Filename
        End With
        Try
          AddIcon(imlSmall, GetIcon(typeLast, IconSize.Small))
        Catch ex As Exception
        End Try

        Try
          AddIcon(imlLarge, GetIcon(typeLast, IconSize.Large))
        Catch ex As Exception

        End Try
        FileTypes(lngX).ImageIndex = lngX - 1
      Next

      ShowAllIcons(lvwFiles,
                   imlSmall,
                   imlLarge)

    Catch ex As Exception

    End Try

  End Sub

  ''' <summary>
  ''' Stores each item as "extension§path" in lowercase. An extension is kept only when it differs
  ''' from the previous item's, while each .exe, .ico and .lnk file gets its own entry. For example,
  ''' the sorted items ".exe§c.exe", ".txt§a.txt" and ".txt§b.txt" give the entries .exe/c.exe and
  ''' .txt/a.txt; b.txt is skipped.
  ''' </summary>
  Private Sub GetUniqueFileTypes(ByRef lvw As ListView,
                                 ByRef lst As ListBox)
    Try
      Dim i As Integer
      Dim lastType As String, sSplit
      Dim typeCount As Integer
      ' GetExtension never returns "***", so the first item always starts an entry.
      lastType = "***"
      lst.Items.Clear()
      ' Resets the array to slot 0 only; that slot is never filled.
      ReDim FileTypes(0)
      For Each itmX As ListViewItem In lvw.Items
        lst.Items.Add(LCase(Path.GetExtension(itmX.Text)) & "§" & LCase(itmX.Tag))
      Next

      With lst
        For i = 0 To .Items.Count - 1
          sSplit = Split(LCase(.Items(i)), "§")
          If sSplit(0) = ".exe" Or sSplit(0) = ".ico" Or sSplit(0) = ".lnk" Then
            typeCount = UBound(FileTypes) + 1
            ReDim Preserve FileTypes(typeCount)
            FileTypes(typeCount).Ext = sSplit(0)
            FileTypes(typeCount).Filename = sSplit(1)
            lastType = sSplit(0)
          Else
            If sSplit(0) <> lastType Then
              typeCount = UBound(FileTypes) + 1
              ReDim Preserve FileTypes(typeCount)
              FileTypes(typeCount).Ext = sSplit(0)
              FileTypes(typeCount).Filename = sSplit(1)
              lastType = sSplit(0)
            End If
          End If
        Next
      End With

    Catch ex As Exception

    End Try

  End Sub

  Private Sub ShowAllIcons(ByRef lvw As ListView,
                           iml As ImageList,
                           ISize As IconSize)
    Try
      Dim sExt As String
      Dim PrevExt As String
      Dim iIndex%
      PrevExt = ""
      With lvw
        If ISize = IconSize.Large Then
          .LargeImageList = iml
        ElseIf ISize = IconSize.Small Then
          .SmallImageList = iml
        End If
        For Each itmX As ListViewItem In .Items
          sExt = Path.GetExtension(LCase(itmX.Text))
          If sExt = ".exe" Or sExt = ".ico" Or sExt = ".lnk" Then
            ' These types are looked up by full path because each file has its own entry. Clearing
            ' PrevExt makes the next item do a fresh lookup.
            iIndex = FileTypeImageIndex(itmX.Tag, "file")
            itmX.ImageIndex = iIndex
            PrevExt = ""
          ElseIf sExt = PrevExt Then
            itmX.ImageIndex = iIndex
          Else
            iIndex = FileTypeImageIndex(sExt, "ext")
            itmX.ImageIndex = iIndex
            PrevExt = sExt
          End If
        Next
      End With

    Catch ex As Exception

    End Try

  End Sub

  ''' <summary>
  ''' Does the same mapping as the other overload but sets both image lists. On Error Resume Next
  ''' skips a failing step and carries on.
  ''' </summary>
  Private Sub ShowAllIcons(ByRef lvw As ListView,
      imlS As ImageList,
                           imlL As ImageList)
    Dim sExt As String
    Dim PrevExt As String
    Dim iIndex%
    PrevExt = ""
    On Error Resume Next
    With lvw
      .LargeImageList = imlL
      .SmallImageList = imlS
      For Each itmX As ListViewItem In .Items
        sExt = Path.GetExtension(LCase(itmX.Text))
        If sExt = ".exe" Or sExt = ".ico" Or sExt = ".lnk" Then
          iIndex = FileTypeImageIndex(itmX.Tag, "file")
          itmX.ImageIndex = iIndex
          PrevExt = ""
        ElseIf sExt = PrevExt Then
          itmX.ImageIndex = iIndex
        Else
          iIndex = FileTypeImageIndex(sExt, "ext")
          itmX.ImageIndex = iIndex
          PrevExt = sExt
        End If
      Next
    End With
  End Sub

  ''' <summary>
  ''' "file" matches against Filename and "ext" against Ext, both ignoring case. Returns the entry's
  ''' ImageIndex, or -1 when nothing matches or SearchType is neither value, which leaves the item
  ''' without an image.
  ''' </summary>
  Private Function FileTypeImageIndex(strSearch As String,
                                      SearchType As String) As Integer
    Try
      Dim typeCounter%
      If SearchType = "file" Then
        For typeCounter = LBound(FileTypes) To UBound(FileTypes)
          If LCase(strSearch) = LCase(FileTypes(typeCounter).Filename) Then
            FileTypeImageIndex = FileTypes(typeCounter).ImageIndex
            Exit Function
          End If
        Next
      ElseIf SearchType = "ext" Then
        For typeCounter = LBound(FileTypes) To UBound(FileTypes)
          ' Slot 0 has no Ext, so this check skips it.
          If Not FileTypes(typeCounter).Ext Is Nothing Then
            If LCase(strSearch) = LCase(FileTypes(typeCounter).Ext) Then
              FileTypeImageIndex = FileTypes(typeCounter).ImageIndex
              Exit Function
            End If
          End If
        Next
      End If
    Catch ex As Exception

    End Try

    ' Reached only when no match was found. Exit Function above returns the index already
    ' assigned.
    FileTypeImageIndex = -1

  End Function

  ''' <summary>
  ''' A blank bitmap of the list's size replaces a missing icon, so image positions stay aligned
  ''' with the FileTypes entries.
  ''' </summary>
  Private Sub AddIcon(iml As ImageList, ico As Drawing.Icon)
    If ico Is Nothing Then
      iml.Images.Add(New Bitmap(iml.ImageSize.Width, iml.ImageSize.Height))
    Else
      iml.Images.Add(ico)
    End If
  End Sub

  Private Function GetIcon(Filename As String,
                           iSize As IconSize) As Drawing.Icon

    Try
      Dim shinfo As New SHFileInfo()
      Dim h As IntPtr
      ' Use this to get the small Icon
      If iSize = IconSize.Small Then
        ' Attributes are 0 and SHGFI_USEFILEATTRIBUTES is not set, so the shell inspects the real
        ' file on disk.
        h = SHGetFileInfo(Filename, 0, shinfo,
                                Marshal.SizeOf(shinfo),
                                SHGFI_ICON Or SHGFI_SMALLICON)
        ' Use this to get the large Icon
      ElseIf iSize = IconSize.Large Then
        h = SHGetFileInfo(Filename, 0, shinfo,
                                Marshal.SizeOf(shinfo),
                                SHGFI_ICON)
      End If

      Try
        ' Icon.FromHandle does not own the handle, so Clone makes a separate copy before
        ' DestroyIcon frees the native icon. If hIcon is zero, FromHandle throws and GetIcon
        ' returns Nothing.
        GetIcon =
          CType(System.Drawing.Icon.FromHandle(shinfo.hIcon).Clone(), Drawing.Icon)
      Catch ex As Exception
      End Try
      ' Releases the shell-allocated icon handle so repeated calls do not build up native icons.
      If shinfo.hIcon <> IntPtr.Zero Then DestroyIcon(shinfo.hIcon)
    Catch ex As Exception
      ' If extraction fails, return Nothing
    End Try

  End Function
End Class

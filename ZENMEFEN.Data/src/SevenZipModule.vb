Option Strict On
Imports SevenZip

Module SevenZipModule

 ''' <summary>
 ''' Imposta il percorso delle librerie di 7-zip.
 ''' </summary>
 Public Sub SetSevenZipLibPath()
  ' 7za.dll must match the process bitness, or it fails to load.
  If Environment.Is64BitProcess Then
   SevenZipBase.SetLibraryPath(IO.Path.Combine(SHA.AppPath, "x64", "7za.dll"))
  Else
   SevenZipBase.SetLibraryPath(IO.Path.Combine(SHA.AppPath, "x86", "7za.dll"))
  End If
 End Sub

End Module

Imports System.IO
Imports System.Reflection

Module ModInstallPDF

    ''' <summary>
    ''' On the web this returns False without writing anything.
    ''' </summary>
    Friend Function ModPDFinstall() As Boolean
        Dim bInstalled As Boolean = False
        If ModCustomer.bmWeb Then Return False 'not updating the web server
        Try
            Dim sfile As String = "PdfSharp.dll"
            Dim smPath As String = modfunGetOurFolder() & sfile
            Dim oAssembly = Assembly.GetExecutingAssembly()

            ' Get the list of resources in the assembly
            Dim resources = oAssembly.GetManifestResourceNames()
            For Each resourceName In resources
                ' The first resource whose name contains the DLL name, compared
                ' case-insensitively, is written next to the program. FileMode.Create
                ' overwrites any existing copy.
                If resourceName.ToLower().IndexOf(sfile.ToLower()) <> -1 Then
                    ' Get the resource stream and write it to the file path
                    Using resourceStream = oAssembly.GetManifestResourceStream(resourceName)
                        If resourceStream IsNot Nothing Then
                            Using reader = New BinaryReader(resourceStream)
                                Dim buffer = reader.ReadBytes(resourceStream.Length)
                                Using fileStream = New FileStream(smPath, FileMode.Create)
                                    Using writer = New BinaryWriter(fileStream)
                                        writer.Write(buffer)
                                    End Using
                                End Using
                            End Using
                        End If
                    End Using
                    Exit For
                End If
            Next
            ' Also returns True when no resource matched and nothing was written.
            bInstalled = True
        Catch ex As Exception
            MsgBox("Error initializing PDF resource file" & smFeed & ex.ToString(), MsgBoxStyle.Information)
            bInstalled = False
        End Try
        Return bInstalled
    End Function

    ''' <summary>
    ''' Gives PDFsharp the fonts of a machine without Windows fonts (the font folder
    ''' /usr/share/fonts), once, before the first PDF is drawn.
    ''' </summary>
    Friend Sub ModPDFsubSetFontResolver()
        If PdfSharp.Fonts.GlobalFontSettings.FontResolver Is Nothing AndAlso Directory.Exists(ModPDFFontResolver.smFontFolder) Then
            PdfSharp.Fonts.GlobalFontSettings.FontResolver = New ModPDFFontResolver
        End If
    End Sub

End Module

''' <summary>
''' PDFsharp font resolver serving the TrueType files under smFontFolder. A family is found by its
''' file name without spaces ("DejaVu Sans" bold is DejaVuSans-Bold.ttf); a family the machine does
''' not have is drawn in DejaVu Sans. A style without its own file is simulated.
''' </summary>
Friend Class ModPDFFontResolver
    Implements PdfSharp.Fonts.IFontResolver

    Friend Const smFontFolder As String = "/usr/share/fonts"
    Private ReadOnly dFiles As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Friend Sub New()
        For Each sFile As String In Directory.GetFiles(smFontFolder, "*.ttf", SearchOption.AllDirectories)
            Dim sName As String = Path.GetFileNameWithoutExtension(sFile)
            If Not dFiles.ContainsKey(sName) Then dFiles.Add(sName, sFile)
        Next
    End Sub

    Public Function ResolveTypeface(ByVal familyName As String, ByVal bold As Boolean, ByVal italic As Boolean) As PdfSharp.Fonts.FontResolverInfo Implements PdfSharp.Fonts.IFontResolver.ResolveTypeface
        Dim saStyles() As String = {""}
        If bold And italic Then
            saStyles = {"-BoldOblique", "-BoldItalic"}
        ElseIf bold Then
            saStyles = {"-Bold"}
        ElseIf italic Then
            saStyles = {"-Oblique", "-Italic"}
        End If
        For Each sFamily As String In New String() {familyName.Replace(" ", ""), "DejaVuSans"}
            For Each sStyle As String In saStyles
                If dFiles.ContainsKey(sFamily & sStyle) Then Return New PdfSharp.Fonts.FontResolverInfo(sFamily & sStyle)
            Next
            If dFiles.ContainsKey(sFamily) Then Return New PdfSharp.Fonts.FontResolverInfo(sFamily, bold, italic)
            If dFiles.ContainsKey(sFamily & "-Regular") Then Return New PdfSharp.Fonts.FontResolverInfo(sFamily & "-Regular", bold, italic)
        Next
        For Each sName As String In dFiles.Keys
            Return New PdfSharp.Fonts.FontResolverInfo(sName, bold, italic)
        Next
        Return Nothing
    End Function

    Public Function GetFont(ByVal faceName As String) As Byte() Implements PdfSharp.Fonts.IFontResolver.GetFont
        Return File.ReadAllBytes(dFiles(faceName))
    End Function
End Class

' Stand-in for the setup compiler, a host program that isn't rebuilt here: it packs the template
' setup file from the Setups folder and the setup's configuration into one zip named after the
' brand. Signing needs the maker's certificate, which can't be had: nothing is signed.
Imports System.IO
Imports System.IO.Compression

Namespace AutoprovLibs.v2

    Public Class Setup
        Public Enum SoftwarePackageType
            Action__autoprov_Setup
        End Enum

        Public Enum OutputType
            byte_array
        End Enum

        Public Shared Sub BuildSoftwarePackage(packType As SoftwarePackageType, schemeGUID As String, isBrand As Boolean, brand As String, brandName As String, brandLongName As String, softwareFolder As String, versionInfo As Structures.SoftwareTemplateFileInfo, aprContent As Byte(), templateParams As String, signEnabled As Boolean, output As OutputType, ByRef setupName As String, ByRef setupContent As Byte(), ByRef buildEx As Exception)
            Try
                Dim template As Byte() = File.ReadAllBytes(Path.Combine(softwareFolder, versionInfo.TemplateFile))
                Using ms As New MemoryStream
                    Using zip As New ZipArchive(ms, ZipArchiveMode.Create, True)
                        AddEntry(zip, versionInfo.TemplateFile, template)
                        AddEntry(zip, "setup.apr", aprContent)
                    End Using
                    setupContent = ms.ToArray()
                End Using
                setupName = If(brandName > "", brandName, brand) & ".zip"
            Catch ex As Exception
                buildEx = ex
            End Try
        End Sub

        Private Shared Sub AddEntry(zip As ZipArchive, name As String, content As Byte())
            Using entry As Stream = zip.CreateEntry(name).Open()
                entry.Write(content, 0, content.Length)
            End Using
        End Sub
    End Class

End Namespace

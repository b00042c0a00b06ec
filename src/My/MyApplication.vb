' Lets the application run with several libraries that are embedded in its own assembly as
' resources rather than shipped as separate files. The Startup handler registers
' MyResolveEventHandler with the AppDomain, and the runtime calls it whenever an assembly
' reference cannot be found in the usual locations. The handler matches the requested simple name,
' reads the matching embedded DLL into a byte array and loads it from memory. Unmatched names and
' any failure return Nothing, which leaves the runtime's normal load failure in place.
Imports System.IO
Imports System.Reflection

Namespace My
Partial Friend Class MyApplication

    Private Sub AppStart(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

        ' Registration happens at Startup so the handler is in place before code that uses the
        ' embedded libraries first runs.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf MyResolveEventHandler

    End Sub


    Private Shared Function MyResolveEventHandler(ByVal sender As Object, ByVal e As ResolveEventArgs) As System.Reflection.Assembly

        Try


            Dim AssemblyName As String = "PELNEDOR_OEM4"
            Dim ResourceName = "PELNEDOR"

            Dim bytes() As Byte
            Dim assembly_me As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim req_assembly_name As System.Reflection.AssemblyName
            ' Parsing the full display name lets the Select compare only the simple name, so
            ' version, culture and key token in the request are ignored.
            req_assembly_name = New System.Reflection.AssemblyName(e.Name)

            Select Case req_assembly_name.Name

                ' Satellite resource lookups for the application's own assembly are declined so
                ' the runtime falls back to its default resources.
                Case AssemblyName & ".resources"
                    Return Nothing
                Case "PdfFileWriter"
                    Using memStream As New MemoryStream
                        ' A missing resource makes GetManifestResourceStream return Nothing and
                        ' the StreamReader constructor throw, which the Catch turns into Nothing;
                        ' only BaseStream is read, so the bytes are copied without text decoding.
                        Using dllStream As New StreamReader(assembly_me.GetManifestResourceStream(ResourceName & ".PdfFileWriter.dll"))
                            dllStream.BaseStream.CopyTo(memStream) : bytes = memStream.ToArray
                        End Using
                    End Using
                    Return Assembly.Load(bytes)

                Case "DocumentFormat.OpenXml"
                    Using memStream As New MemoryStream
                        Using dllStream As New StreamReader(assembly_me.GetManifestResourceStream(ResourceName & ".DocumentFormat.OpenXml.dll"))
                            dllStream.BaseStream.CopyTo(memStream) : bytes = memStream.ToArray
                        End Using
                    End Using
                    Return Assembly.Load(bytes)

                Case "SpreadsheetLight"
                    Using memStream As New MemoryStream
                        Using dllStream As New StreamReader(assembly_me.GetManifestResourceStream(ResourceName & ".SpreadsheetLight.dll"))
                            dllStream.BaseStream.CopyTo(memStream) : bytes = memStream.ToArray
                        End Using
                    End Using
                    Return Assembly.Load(bytes)


                Case "DocX"
                    Using memStream As New MemoryStream
                        Using dllStream As New StreamReader(assembly_me.GetManifestResourceStream(ResourceName & ".DocX.dll"))
                            dllStream.BaseStream.CopyTo(memStream) : bytes = memStream.ToArray
                        End Using
                    End Using
                    Return Assembly.Load(bytes)

                'Microsoft.VisualBasic.PowerPacks.Vs
                Case "Microsoft.VisualBasic.PowerPacks.Vs"
                    Using memStream As New MemoryStream
                        Using dllStream As New StreamReader(assembly_me.GetManifestResourceStream(ResourceName & ".Microsoft.VisualBasic.PowerPacks.VS.dll"))
                            dllStream.BaseStream.CopyTo(memStream) : bytes = memStream.ToArray
                        End Using
                    End Using
                    Return Assembly.Load(bytes)


                ' Any other name returns Nothing, so the runtime carries on with its own
                ' resolution failure.
                Case Else

                    Return Nothing

            End Select

        Catch ex As Exception
            ' Failures such as an unreadable resource or an invalid image become Nothing, so no
            ' exception escapes from the resolve event.
            Return Nothing

        End Try

    End Function

End Class
End Namespace

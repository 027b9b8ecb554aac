' Copies user settings forward once per major.minor version of the application. It scans the
' Solvilix folder under the user's local AppData for Comparateur.exe user.config files, keeps the
' most recently written one, and copies each setting it lists into My.Settings. If the search, the
' load or the section lookup fails, it runs load_parameters and save_parameters instead. Both
' paths end by storing the version in settingsrestored and saving, so later starts of that version
' skip the work. Option Compare Text makes the file-name tests case-insensitive.
Option Compare Text
Imports System.Configuration
Imports System.Xml
Module RestoSett
   Public Sub restore_settings()


        Dim settingsFolder As String
        Dim newestConfig As String
        Dim Names() As String
        Dim separationDate As DateTime
        Dim lastWrite As DateTime
        Dim version As String


        version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
        ' This differs when the current version has not yet been through the restore.
        If My.Settings.settingsrestored <> version Then
            settingsFolder = Environment.GetEnvironmentVariable("UserProfile") & "\AppData\Local\Solvilix"
            newestConfig = ""



            Try

                ' A missing folder makes this throw, and control goes to the outer Catch.
                Names = IO.Directory.GetFiles(settingsFolder, "*.*", System.IO.SearchOption.AllDirectories)
                If Names.Length = 0 Then
                Else
                    separationDate = New DateTime(2000, 1, 1)


                    For Each Name As String In Names
                        If InStr(Name, "Comparateur.exe") <> 0 Then

                            If Right(Name, 11) = "user.config" Then
                                lastWrite = System.IO.File.GetLastWriteTime(Name)

                                ' The strict comparison keeps the earlier-listed file when write
                                ' times are equal.
                                If lastWrite > separationDate Then
                                    separationDate = lastWrite
                                    newestConfig = Name
                                End If

                            End If

                        End If

                    Next

                    load_parameters()
                    Dim monDocument As XmlDocument
                    Dim leNode As XmlNode
                    monDocument = New XmlDocument()
                    ' With no match, newestConfig is still empty, so Load throws and the outer Catch
                    ' runs.
                    monDocument.Load(newestConfig)

                    For Each leNode In monDocument.SelectSingleNode("//Comparateur.My.MySettings").ChildNodes
                        ' An unknown name gives Nothing here, and the inner Try then skips that
                        ' entry.
                        Dim ValueByKey As SettingsPropertyValue = My.Settings.PropertyValues(leNode.Attributes("name").Value)

                        Try
                            ' Non-string settings are read back with their type's converter, as the
                            ' file stores them; unparsable text fails, and a failure here skips only
                            ' that entry.
                            If ValueByKey.PropertyValue.GetType().ToString() = "System.String" Then
                                ' The value is the text inside the element's first child.
                                ValueByKey.PropertyValue = leNode.FirstChild.FirstChild.Value.ToString()
                            Else
                                ValueByKey.PropertyValue = ComponentModel.TypeDescriptor.GetConverter(ValueByKey.PropertyValue.GetType()).ConvertFromInvariantString(leNode.FirstChild.FirstChild.Value.ToString())
                            End If
                        Catch ex As Exception

                        End Try

                    Next
                    My.Settings.Save()
                End If

            Catch ex As Exception
                load_parameters()
                save_parameters()
                My.Settings.Save()
            End Try
            ' This is set after the fallback too, so a failed restore is not retried for this
            ' version.
            My.Settings.settingsrestored = version
            My.Settings.Save()
        End If
    End Sub
End Module

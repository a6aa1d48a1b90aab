''' <summary>
''' Writes a user file from its map, either always or only when the file is missing.
''' </summary>
Public MustInherit Class UserFileInitializer
    Protected userFileMap As UserFileMap
    Public MustOverride Sub InitializeFile()
    Protected Sub New(ByVal userFileMap As UserFileMap)
        Me.userFileMap = userFileMap
    End Sub
    Protected Sub ForcedCopy()
        ' Write opens with OpenOrCreate, which does not truncate. Deleting first stops a longer
        ' old file from leaving bytes past the new content.
        If userFileMap.DestinationFileExists Then
            If Not SharedLib.InvokeActionWithRetryForFileInUseException(Sub()
                                                                            ' To avoid locking problems the original file is deleted and recreated
                                                                            userFileMap.DeleteDestinationFile()
                                                                        End Sub, 3, 10) Then
                ' To avoid failure opening the file, create it even if we failed to delete it
                ' Handling this situation properly is out of scope for now and risk to be very soon confusing for the user, giving him many chances to get messages.
            End If
        End If
        ' Write is attempted whether or not the delete succeeded.
        If Not SharedLib.InvokeActionWithRetryForFileInUseException(Sub()
                                                                        userFileMap.Write()
                                                                    End Sub, 3, 10) Then
        End If
    End Sub
    Protected Sub CopyOrMigrate()
        If Not SharedLib.InvokeActionWithRetryForFileInUseException(Sub()
                                                                        ' An existing file is never overwritten here. It is
                                                                        ' handed to Migrate, which does nothing unless
                                                                        ' overridden.
                                                                        If Not userFileMap.DestinationFileExists Then
                                                                            ForcedCopy()
                                                                            Exit Sub
                                                                        End If
                                                                        Migrate()
                                                                    End Sub, 3, 10) Then
        End If
    End Sub
    Protected Sub Delete()
        If Not SharedLib.InvokeActionWithRetryForFileInUseException(Sub()
                                                                        If userFileMap.DestinationFileExists Then
                                                                            userFileMap.DeleteDestinationFile()
                                                                        End If
                                                                    End Sub, 3, 10) Then
        End If
    End Sub
    Protected Overridable Sub Migrate()
    End Sub
End Class

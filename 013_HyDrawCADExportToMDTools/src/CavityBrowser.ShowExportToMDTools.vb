' Reads the active drawing's manifold data into the panel after working out where the MDTools
' library lives: a file path, or a SQL Server whose user name and password are stored encrypted.
' In SQL mode the decryptor must be built before validation, because the connection test decrypts
' the credentials. ShowExportToMDTools is the entry point. It fills objManifoldHI and NetLists,
' which the other partial files read. ChkForSameItemID turns duplicate component item IDs among
' cavities into one user message.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports VESTDatabaseutility
Imports System.Data.OleDb
Imports System.IO
Imports System.Security.Cryptography

Partial Public Class CavityBrowser
    Inherits System.Windows.Forms.UserControl

    Private WithEvents acDoc As Document
    Private WithEvents ComponentsNodeHI As System.Windows.Forms.TreeNode
    Private WithEvents ExternalPortsNodeHI As System.Windows.Forms.TreeNode
    Private WithEvents OrificeNodeHI As System.Windows.Forms.TreeNode

#Region "Methods"

    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub


    Private WithEvents docmanager As DocumentCollection

    ''' <summary>
    ''' Shared across instances and reset at the start of each ShowExportToMDTools call. The library
    ''' counts as available when a file path is set or the SQL option is on.
    ''' </summary>
    Public Shared IsMDToolsLibAvail As Boolean = False

    Public Function ShowExportToMDTools() As Boolean
        Try
            IsMDToolsLibAvail = False

            Dim CUtility As New HyDrawCAD2021_Utility.CUtility
            If CUtility.MDToolLibraryPath.Trim() <> "" Or CUtility.UseMDToolsSQLLibrary Then
                IsMDToolsLibAvail = True
            End If

            If IsMDToolsLibAvail Then
                UseMDToolsSQLDB = CUtility.UseMDToolsSQLLibrary
                If UseMDToolsSQLDB = False Then

                    MDToolsLibraryPath = CUtility.MDToolLibraryPath
                Else
                    ' Must run before ValidateSQLLibraryPath, since Checkconnection calls
                    ' DecryptText, which uses the decryptor created here.
                    SetEncryptor()
                    If ValidateSQLLibraryPath(CUtility) = False Then
                        Return False
                    End If

                    ' The user name and password are copied still encrypted, exactly as CUtility
                    ' returns them. Only Checkconnection decrypts them.
                    UseSQlParam.DataSource = CUtility.SQLServerName
                    UseSQlParam.UserName = CUtility.SQLUserName
                    UseSQlParam.Password = CUtility.SQLPassword
                    UseSQlParam.InchDatabase = CUtility.SQLInchMDToolDatabase
                    UseSQlParam.MMDatabase = CUtility.SQLMMMDToolDatabase
                    UseSQlParam.CommonDatabase = CUtility.SQLCommonMDToolDatabase

                    CUtility = Nothing
                End If
            End If

            docmanager = Acad.DocumentManager


            ' just turning off the cross-thread exception.  Dangerous, but works.
            Control.CheckForIllegalCrossThreadCalls = False

            Dim MDFilesPath As String = ""

            ' In SQL mode MDToolsLibraryPath is not assigned in this method, so the text box shows
            ' whatever value it already held.
            txtSchematicNameHI.Text = MDToolsLibraryPath

            Dim cc As New HyDrawCAD_CommonFunction.CCommand
            acDoc = Acad.DocumentManager.MdiActiveDocument


            Try
                objManifoldHI = New VESTManifoldObject.Manifold
                oManifoldDataInterface = New HyDrawCAD_ManifoldInterface.ManifoldInterface(PublicFunctions.msgboxCaption)

                ' The status message is shown only after the manifold data loads. When
                ' GetManifoldData returns False, the method returns False with nothing to hide and
                ' no message.
                If oManifoldDataInterface.GetManifoldData(objManifoldHI) Then
                    NetLists = oManifoldDataInterface.GetNetInfo()

                    cc.ShowStatusMessage(resManager.GetString("ReadingDataFromTheDrawing"))
                    If PopulateExportToMDTools() = False Then
                        cc.HideStausMessage()
                        Return False
                    End If
                Else
                    Return False
                End If

            Catch ex As Exception
                cc.HideStausMessage()
                MsgBox(resManager.GetString("FollowingErrorOccurredWhileReadingTheDrawing") + vbNewLine + ex.Message, MsgBoxStyle.OkOnly, PublicFunctions.msgboxCaption)
                Return False
            End Try
            cc.HideStausMessage()

            Return True


        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Checks run in order and stop at the first failure, each with its own message. At least one
    ''' of the inch or mm databases must be named. The connection is tried only after all names
    ''' pass. An exception lands in the empty Catch and the function returns the Boolean default,
    ''' False.
    ''' </summary>
    Private Function ValidateSQLLibraryPath(ByVal oUtility As HyDrawCAD2021_Utility.CUtility) As Boolean
        Try
            If oUtility.SQLServerName Is Nothing OrElse oUtility.SQLServerName = "" Then
                MsgBox(resManager.GetString("SqlServerNameIsBlank"), MsgBoxStyle.OkOnly, PublicFunctions.msgboxCaption)
                Return False
            End If

            If oUtility.SQLCommonMDToolDatabase Is Nothing OrElse oUtility.SQLCommonMDToolDatabase = "" Then
                MsgBox(resManager.GetString("MiscellaneousLibraryPathIsBlank"), MsgBoxStyle.OkOnly, PublicFunctions.msgboxCaption)
                Return False
            End If

            If (oUtility.SQLInchMDToolDatabase Is Nothing OrElse oUtility.SQLInchMDToolDatabase = "") And (oUtility.SQLMMMDToolDatabase Is Nothing OrElse oUtility.SQLMMMDToolDatabase = "") Then
                MsgBox(resManager.GetString("CavityLibraryPathIsBlank"), MsgBoxStyle.OkOnly, PublicFunctions.msgboxCaption)
                Return False
            End If

            If Checkconnection(oUtility) = False Then
                MsgBox(resManager.GetString("CantConnectToSqlServer"), MsgBoxStyle.OkOnly, PublicFunctions.msgboxCaption)
                Return False
            End If

            Return True
        Catch
        End Try
    End Function


    Private Function Checkconnection(ByVal oUtility As HyDrawCAD2021_Utility.CUtility) As Boolean
        Dim userID As String
        Dim password As String
        Dim strDataSource As String
        Dim conString As String

        strDataSource = oUtility.SQLServerName
        ' A value that cannot be decrypted comes back as "", so the connection is tried with an
        ' empty user or password and fails, rather than throwing here.
        userID = DecryptText(oUtility.SQLUserName)
        password = DecryptText(oUtility.SQLPassword)

        Dim builder As New OleDbConnectionStringBuilder()
        builder.Provider = "MSOLEDBSQL"
        builder.DataSource = strDataSource
        builder("User id") = userID
        builder("Password") = password
        conString = builder.ConnectionString

        Dim cn As OleDbConnection
        cn = New OleDbConnection(conString)
        ' Whether Open succeeds or throws, the Finally disposes the connection, including on the
        ' Return False path.
        Try
            cn.Open()
        Catch ex As Exception
            Return False
        Finally
            cn.Dispose()
            cn = Nothing
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Any failure, such as text that is not valid Base64 or bad padding, returns "". One Read
    ''' fills a buffer one byte longer than the ciphertext, and only the bytes actually read are
    ''' decoded as UTF-8.
    ''' </summary>
    Friend Function DecryptText(sCipherText As String) As String
        Try
            Dim buffer As Byte() = Convert.FromBase64String(sCipherText)
            Dim ms As New MemoryStream(buffer)
            Dim cs As New CryptoStream(ms, Me.decryptor, CryptoStreamMode.Read)

            Dim result(buffer.Length) As Byte
            Dim decryptedByteCount As Integer = cs.Read(result, 0, result.Length)
            ms.Close()
            cs.Close()
            Return enc.GetString(result, 0, decryptedByteCount)
        Catch
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Compares each pair of cavities I &lt; K, numbered from 1. Two footprint cavities may share a
    ''' ComponentID when they belong to the same footprint. They count as duplicates only when their
    ''' FootPrintIDs differ. Any other pair with equal ComponentIDs counts. Returns String.Empty
    ''' when none are found.
    ''' </summary>
    Private Function ChkForSameItemID() As String
        ChkForSameItemID = String.Empty
        Dim SameCmpItemID As New Collection
        For I As Integer = 1 To objManifoldHI.NumberOfCavities
            Dim Cavty1 As VESTManifoldObject.Cavity = objManifoldHI.GetCavity(I)

            For K As Integer = I + 1 To objManifoldHI.NumberOfCavities
                Dim Cavty2 As VESTManifoldObject.Cavity = objManifoldHI.GetCavity(K)

                If Cavty1.IsFootPrint And Cavty2.IsFootPrint Then
                    If Cavty1.ComponentID = Cavty2.ComponentID And Cavty1.FootPrintID <> Cavty2.FootPrintID Then
                        ' The "ItemID" key keeps each ID in the collection once, in the order it
                        ' was first found.
                        If SameCmpItemID.Contains("ItemID" & Cavty1.ComponentID) = False Then
                            SameCmpItemID.Add(Cavty1.ComponentID, "ItemID" & Cavty1.ComponentID)
                        End If
                    End If
                Else
                    If Cavty1.ComponentID = Cavty2.ComponentID Then
                        If SameCmpItemID.Contains("ItemID" & Cavty1.ComponentID) = False Then
                            SameCmpItemID.Add(Cavty1.ComponentID, "ItemID" & Cavty1.ComponentID)
                        End If
                    End If
                End If

            Next
        Next
        If SameCmpItemID.Count > 0 Then
            If SameCmpItemID.Count > 1 Then
                Dim AllID As String
                AllID = String.Empty
                ' For IDs 5, 7 and 9 this builds "5,7" and then appends the localized "And",
                ' giving "5,7 And 9" before the trailing period.
                For I As Integer = 1 To SameCmpItemID.Count

                    If I = 1 Then
                        AllID = SameCmpItemID.Item(I)
                    ElseIf I = SameCmpItemID.Count Then
                        AllID = AllID & " " & resManager.GetString("And") & " " & SameCmpItemID.Item(I)
                    Else
                        AllID = AllID & "," & SameCmpItemID.Item(I)
                    End If
                Next

                ChkForSameItemID = resManager.GetString("ThereAreMultipleComponentsWithItemid") & AllID & "."
            Else

                ChkForSameItemID = resManager.GetString("ThereAreMultipleComponentsWithItemid") & SameCmpItemID.Item(1) & "."
            End If

        End If

    End Function


    Private Function ChkNetList() As String
        Dim IsNetListUpdated As Boolean = False
        If objManifoldHI.NumberOfNets = 0 Then
            IsNetListUpdated = False
        End If

        If IsNetListUpdated Then
            Return resManager.GetString("ErrorInNetListRecreateTheNetListToFixTheError")
        End If

        Return String.Empty

    End Function


#Region "Encrypt/Decrypt SQL User and Password path"

    ''' <summary>
    ''' Runs only while enc is Nothing, so the decryptor is built once per instance and reused. The
    ''' key is 32 bytes and the IV 16 bytes, used with CBC mode.
    ''' </summary>
    Friend Sub SetEncryptor()
        If enc Is Nothing Then
            Dim Key As Byte() = New Byte(31) {} ' placeholder
            Dim IV As Byte() = New Byte(15) {} ' placeholder

            Dim Crypto As New System.Security.Cryptography.RijndaelManaged()
            Crypto.Mode = System.Security.Cryptography.CipherMode.CBC

            enc = New System.Text.UTF8Encoding

            decryptor = Crypto.CreateDecryptor(Key, IV)
        End If
    End Sub

#End Region


#End Region

End Class

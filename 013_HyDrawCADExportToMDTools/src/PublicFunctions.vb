Imports System.Globalization
Imports HyDrawCAD_Exception
Imports System.Data
Imports RenneRo.ResManager
Imports HyDrawCAD2021_Utility
Imports System.IO
''' <summary>
''' Shared helpers for the export: status display, cavity library lookups, envelope outline strings,
''' unit conversion and service error routing. Module fields are shared by every caller.
''' </summary>
Module PublicFunctions
    ''' <summary>
    ''' Common class to show information the status of activity that the application is doing
    ''' </summary>
    ''' <remarks></remarks>
    Public mStatus As New HyDrawCAD_CommonFunction.CCommand
    ''' <summary>
    ''' To set message according to chosen language for the activity that the application is doing
    ''' </summary>
    ''' <remarks></remarks>
    Private oResManager As New RenneRo.ResManager
    ''' <summary>
    ''' variable store the value of message box caption
    ''' </summary>
    ''' <remarks></remarks>
    Public msgboxCaption As String = oResManager.GetString("ExportToMdtools")
    ''' <summary>
    ''' variable store the value of footprint envelope text
    ''' </summary>
    ''' <remarks></remarks>
    Public FPEnvelope As String = oResManager.GetString("FpEnvelope")
    ''' <summary>
    ''' Unlike FPEnvelope, this value is a fixed literal and is not taken from the resources.
    ''' </summary>
    Public ComponentEnvelope As String = "ComponentEnvelope"
    'mvarStatus variable is used to set in status dialog messages according to method which call this method 
    Private mvarStatus As String = oResManager.GetString("ConnectingToQuickmanifolds")
    ''' <summary>
    ''' This method is used to show communicating to quickmanifolds status message
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShowStatudsDialog(ByVal Status As String, _
    Optional ByVal StatusBoxTitle As String = "Submitting Circuit")
        ' The message is kept so that UnHideStatusDialogs can show it again after a hide.
        mvarStatus = Status
        mStatus.ShowStatusMessage(mvarStatus)
    End Sub
    ''' <summary>
    ''' This method is used to close the status message 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CloseStatusDialogs()
        mStatus.HideStausMessage()
        ' mStatus is Nothing after this call, so other status methods need a new instance assigned
        ' first.
        mStatus = Nothing
    End Sub
    ''' <summary>
    ''' This method is used to hide the status message 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub HideStatusDialogs()
        mStatus.HideStausMessage()
    End Sub
    ''' <summary>
    ''' This method is used to show the status message 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UnHideStatusDialogs()
        ' This re-shows whatever message was set last.
        mStatus.ShowStatusMessage(mvarStatus)
    End Sub
    ''' <summary>
    ''' This method is used to avoid special characters when processing exceptions 
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ReplaceSpecialCharatersInXmlString(ByVal s As String) As String
        ' The ampersand must be escaped first; if it came later, the ampersands added by the other
        ' replacements would be escaped a second time.
        s = s.Replace("&", "&" & "amp;")
        s = s.Replace("<", "&" & "lt;")
        s = s.Replace(">", "&" & "gt;")
        s = s.Replace("""", "&" & "quot;")
        s = s.Replace("'", "&" & "apos;")
        Return s
    End Function
    ''' <summary>
    ''' This method is used to update status into status dialog
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateStatuss(ByVal status As String, _
    Optional ByVal StatusTitleText As String = "Submitting Circuit")
        mvarStatus = status
        mStatus.ShowStatusMessage(mvarStatus)
    End Sub
    ''' <summary>
    ''' This method is used to show OK of status dialog
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateStatusShowOKs(ByVal status As String)
        mvarStatus = status
        mStatus.ShowStatusMessage(mvarStatus)
    End Sub
    ''' <summary>
    ''' This method is used to get foot print cavities and mapped sicv cavities from server based on cavity names(metric and inch)
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetFootPrintCavitiesFromServer(ByVal userName As String, _
    ByVal password As String, ByVal CavityNames() As String, _
    ByRef SICVCavityNames As ComponentModel.BindingList(Of String)) As Boolean

    End Function
    ''' <summary>
    ''' This method is used to get outline datas from server based on modelfamily like outline data caegory, value, description
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetOtlineDataFromServer(ByVal userName As String, _
    ByVal password As String, ByVal ModelFamily As String, ByVal Manufacturer As String, _
    ByRef OutlineCategory() As String, ByRef OutlineValue() As String, ByRef Description() As String) As Boolean

    End Function
    ''' <summary>
    ''' These hold the last credentials passed to the library lookups. The manufacturer and model
    ''' family lookups fall back to them.
    ''' </summary>
    Private oUserName As String
    Private oPwd As String
    ''' <summary>
    ''' This method is used to get fp envelope data for mdtools from mdtools cavity library
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetFootPrintEnvelopeFromServer(ByVal userName As String, _
    ByVal password As String, ByVal CavityName As String, ByVal LengthUnit As String, _
    Optional ByVal MDToolsMode As Boolean = False) As String
        Dim tmpStr As String = String.Empty
        ' The credentials are stored before the mode check, so they are recorded even when no
        ' lookup happens.
        oUserName = userName
        oPwd = password
        ' Outside MDTools mode the library is not opened and the result is always empty.
        If MDToolsMode = False Then
            Return tmpStr
        End If
        Dim MDToolsLookup As VESTDatabaseutility.CavityLibrary = Nothing
        Dim oUtility As New HyDrawCAD2021_Utility.CUtility
        Dim mDBPath As String = oUtility.MDToolLibraryPath
        oUtility = Nothing
        Try
            ' LengthUnit is handed to the library. The envelope text is then rewritten with local
            ' decimal separators.
            MDToolsLookup = New VESTDatabaseutility.CavityLibrary(mDBPath, LengthUnit)
            tmpStr = MDToolsLookup.GetFootPrintEnvelope(CavityName)
            tmpStr = ConvertEnvelopeDimensionFromEnglishToLocal(tmpStr)
        Catch ex As FileNotFoundException
            MsgBox(oResManager.GetString("MdtoolsCavityLibraryCouldNotBeOpenedPleaseCheckTheLibraryExistsAtSpecifiedLibraryPath"), MsgBoxStyle.OkOnly, msgboxCaption)
            Return String.Empty
        Catch ex As Exception
            MsgBox(oResManager.GetString("MdtoolsCavityLibraryCouldNotBeOpenedPleaseCheckTheLibraryExistsAtSpecifiedLibraryPath"), MsgBoxStyle.OkOnly, msgboxCaption)
            Return String.Empty
        Finally
            ' The Finally block closes the connection even when a Catch block has already
            ' returned.
            If Not MDToolsLookup Is Nothing Then
                MDToolsLookup.CloseConn()
                MDToolsLookup = Nothing
            End If
        End Try
        Return tmpStr
    End Function
    ''' <summary>
    ''' This method is used to get spotface diameter for mdtools from mdtools cavity library 
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetSpotFaceDiameterFromServer(ByVal userName As String, _
    ByVal password As String, ByVal CavityName As String, Optional ByVal MDToolsMode As Boolean = False, _
    Optional ByVal LengthUnit As String = "Inch") As String
        Dim tmpStr As String = String.Empty
        oUserName = userName
        oPwd = password
        If MDToolsMode = False Then
            Return tmpStr
        End If
        Dim oUtility As New HyDrawCAD2021_Utility.CUtility
        Dim mDBPath As String = oUtility.MDToolLibraryPath
        oUtility = Nothing
        Dim MDToolsLookup As VESTDatabaseutility.CavityLibrary = Nothing
        Try
            ' Without an explicit LengthUnit, the library is opened with "Inch".
            MDToolsLookup = New VESTDatabaseutility.CavityLibrary(mDBPath, LengthUnit)
            tmpStr = MDToolsLookup.GetStep0Dia(CavityName)
        Catch ex As FileNotFoundException
            MsgBox(oResManager.GetString("MdtoolsCavityLibraryCouldNotBeOpenedPleaseCheckTheLibraryExistsAtSpecifiedLibraryPath"), MsgBoxStyle.OkOnly, msgboxCaption)
            Return String.Empty
        Catch ex As Exception
            MsgBox(oResManager.GetString("MdtoolsCavityLibraryCouldNotBeOpenedPleaseCheckTheLibraryExistsAtSpecifiedLibraryPath"), MsgBoxStyle.OkOnly, msgboxCaption)
            Return String.Empty
        Finally
            If Not MDToolsLookup Is Nothing Then
                MDToolsLookup.CloseConn()
                MDToolsLookup = Nothing
            End If
        End Try
        Return tmpStr
    End Function
    ''' <summary>
    ''' This method is used to draw rectangular envelope in cad and get envelope data for specified length, height, xdist and ydist
    ''' </summary>
    ''' <remarks></remarks>
    Public Function valEnvelopeDimForRectangle(ByVal L As String, ByVal H As String, ByVal xDist As String, ByVal yDist As String) As String
        Dim EnvelopeData As String
        ' Four "L;x1;y1;x2;y2;" segments trace the rectangle anticlockwise from (-xDist, -yDist).
        ' The String arguments are converted to Double for the arithmetic. For example, L=2, H=1,
        ' xDist=0.5, yDist=0.25 gives corners (-0.5,-0.25), (1.5,-0.25), (1.5,0.75) and
        ' (-0.5,0.75).
        EnvelopeData = "L;" & (-1 * xDist) & ";" & (-1 * yDist) & ";" & L - xDist & ";" & (-1 * yDist) & ";"
        EnvelopeData = EnvelopeData & "L;" & L - xDist & ";" & (-1 * yDist) & ";" & L - xDist & ";" & H - yDist & ";"
        EnvelopeData = EnvelopeData & "L;" & L - xDist & ";" & H - yDist & ";" & (-1 * xDist) & ";" & H - yDist & ";"
        EnvelopeData = EnvelopeData & "L;" & (-1 * xDist) & ";" & H - yDist & ";" & (-1 * xDist) & ";" & (-1 * yDist) & ";"
        Return EnvelopeData
    End Function
    ''' <summary>
    ''' This method is used to draw circular envelope in cad and get envelope data for specified diameter
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ValEnvelopeDimension(ByVal diameter As Double) As String
        Dim out As String
        Dim radius As Double
        ' The radius is rounded to 3 places. The four arcs join (0,-r), (r,0), (0,r), (-r,0) and
        ' return to (0,-r). The last arc has no trailing ";".
        radius = Math.Round(diameter / 2, 3)
        out = "A;0;" & (-1 * radius) & ";" & (radius) & ";0;0;0;"
        out = out & "A;" & radius & ";0;0;" & radius & ";0;0;"
        out = out & "A;0;" & radius & ";" & (-1 * radius) & ";0;0;0;"
        out = out & "A;" & (-1 * radius) & ";0;0;" & (-1 * radius) & ";0;0"
        Return out
    End Function
    ''' <summary>
    ''' This method is used to convert envelope dimension from english unit to metric unit
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ConvertEnvelopeToMetric(ByVal Envelope As String) As String
        Dim FpEnvelope As String = Envelope
        Dim arrEnvelope() As String = FpEnvelope.Split(";")
        Dim ConvertedEnvelope As String = String.Empty
        For index As Integer = 0 To arrEnvelope.Length - 1
            ' Tokens holding "A" or "L" are kept as markers. Every other token must convert to a
            ' number and is scaled by 25.4 to 2 places; for example, 0.5 becomes 12.7.
            If arrEnvelope(index).Contains("A") = False And arrEnvelope(index).Contains("L") = False Then
                arrEnvelope(index) = Math.Round((arrEnvelope(index) * 25.4), 2)
            End If
            If index = 0 Then
                ConvertedEnvelope = ConvertedEnvelope & arrEnvelope(index)
            Else
                ConvertedEnvelope = ConvertedEnvelope & ";" & arrEnvelope(index)
            End If
        Next index
        Return ConvertedEnvelope
    End Function
    ''' <summary>
    ''' This method is used to convert rectangular envelope dimension from english unit to metric unit
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ConvertRectangularEnvelopeToMetric(ByVal Envelope As String) As String
        Dim FpEnvelope As String = Envelope
        Dim arrEnvelope() As String = FpEnvelope.Split(";")
        ' The input is "L;H;xDist;yDist" in inches, and at least four fields are required. For
        ' example, 1.25 becomes 31.75.
        Dim L As Double = Math.Round((arrEnvelope(0) * 25.4), 2)
        Dim H As Double = Math.Round((arrEnvelope(1) * 25.4), 2)
        Dim xDist As Double = Math.Round((arrEnvelope(2) * 25.4), 2)
        Dim yDist As Double = Math.Round((arrEnvelope(3) * 25.4), 2)
        Return L & ";" & H & ";" & xDist & ";" & yDist
    End Function
    ''' <summary>
    ''' This method is used to get where the footprint envelope draw (top-center-bottom,left-center-right)
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetRectangularEnvelopeDetail(ByVal Envelope As String) As String
        Dim FpEnvelope As String = Envelope
        Dim arrEnvelope() As String = FpEnvelope.Split(";")
        ' The four fields are read as numbers and passed on as strings to build the outline.
        Dim L As Double = arrEnvelope(0)
        Dim H As Double = arrEnvelope(1)
        Dim xDist As Double = arrEnvelope(2)
        Dim yDist As Double = arrEnvelope(3)
        Return valEnvelopeDimForRectangle(L, H, xDist, yDist)
    End Function
    ''' <summary>
    ''' This method is used to convert cavity dimension (from string to double) to numeric value
    ''' </summary>
    ''' <remarks></remarks>
    Public Function EvaluateToDouble(ByVal CDia As String) As Double
        CDia = CDia.Trim
        'Convert the decimal into fraction for A/F
        Dim wholeNumber As String
        Dim tmpArr() As String
        Dim tmpStr1 As String
        Dim tmpStr2 As String
        ' Both the empty string and "0" give 0.
        If CDia = "" Then
            EvaluateToDouble = 0
        ElseIf CDia = "0" Then
            EvaluateToDouble = 0
        ElseIf IsNumeric(CDia) Then
            ' A comma is swapped for a dot and the value is then read with a dot as the decimal
            ' separator.
            If CDia.Contains(",") Then
                CDia = CDia.Replace(",", ".")
                Return Double.Parse(CDia, CultureInfo.InvariantCulture)
            End If
            EvaluateToDouble = CDia
        ElseIf Not IsNumeric(CDia) Then
            ' "1-1/2" splits into a whole part and a fraction, giving 1.5. A plain "3/8" gives
            ' 0.375. Either form needs a "/" to supply a denominator.
            tmpArr = Split(CDia, "-")
            If UBound(tmpArr) = 1 Then
                wholeNumber = tmpArr(0)
                tmpArr = Split(tmpArr(1), "/")
                tmpStr1 = tmpArr(0)
                tmpStr2 = tmpArr(1)
                EvaluateToDouble = wholeNumber + (tmpStr1 / tmpStr2)
            Else
                tmpArr = Split(CDia, "/")
                tmpStr1 = tmpArr(0)
                ' A non-numeric numerator returns 0 instead of attempting the division.
                If Not IsNumeric(tmpStr1) Then
                    EvaluateToDouble = 0
                    Exit Function
                End If
                tmpStr2 = tmpArr(1)
                EvaluateToDouble = tmpStr1 / tmpStr2
            End If
        End If
    End Function
    ''' <summary>
    ''' This method is used to check whether dimension is envelope dimension or not in form of combination of radius and legth
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsFPEnvelopeDimension(ByVal dimension As String) As Boolean
        ' The test is case-sensitive. Only a string holding both an "A" and an "L" counts.
        If dimension.Contains("A") And dimension.Contains("L") Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' This method is used to get the type of envelope dimension like circular, rectangular is footprint envelope
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetTypeOfEnvelopeDimension(ByVal envelopDimension As String) As String
        ' The result is a localized label. A string with neither marker gives an empty string.
        If envelopDimension.Contains("A") And envelopDimension.Contains("L") Then
            Return oResManager.GetString("FpEnvelope")
        ElseIf envelopDimension.Contains("A") And Not envelopDimension.Contains("L") Then
            Return oResManager.GetString("Circular")
        ElseIf Not envelopDimension.Contains("A") And envelopDimension.Contains("L") Then
            Return oResManager.GetString("Rectangular")
        End If
        Return String.Empty
    End Function
    ''' <summary>
    ''' This method is used to get dimension of rectangular envelope started xdist distance from cavity and stared ydist distance from cavity
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetRectangularDimension(ByRef l As String, _
    ByRef h As String, ByRef x As String, ByRef y As String, ByVal EnvelopeData As String) As Boolean
        Dim result As Boolean

        ' Upper-casing lets a lowercase "l" split too. Splitting on "L" leaves an empty first part
        ' and one part per segment. Each part starts with ";", so the values sit at indexes 1 to
        ' 4.
        Dim envelopeDetail As String = EnvelopeData.ToUpper
        Dim arrData() As String = envelopeDetail.Split("L")
        Dim subArrEnvelopeDetail() As String

        ' Exactly four line segments are required; otherwise l, h, x and y keep the values passed
        ' in.
        If (arrData.Length = 5) Then
            Dim envelopeDetailX(7) As Double
            Dim envelopeDetailY(7) As Double
            ' First Line detail
            subArrEnvelopeDetail = arrData(1).Split(";")
            envelopeDetailX(0) = subArrEnvelopeDetail(1)
            envelopeDetailY(0) = subArrEnvelopeDetail(2)
            envelopeDetailX(1) = subArrEnvelopeDetail(3)
            envelopeDetailY(1) = subArrEnvelopeDetail(4)
            ' Second Line detail
            subArrEnvelopeDetail = arrData(2).Split(";")
            envelopeDetailX(2) = subArrEnvelopeDetail(1)
            envelopeDetailY(2) = subArrEnvelopeDetail(2)
            envelopeDetailX(3) = subArrEnvelopeDetail(3)
            envelopeDetailY(3) = subArrEnvelopeDetail(4)
            ' Third Line detail
            subArrEnvelopeDetail = arrData(3).Split(";")
            envelopeDetailX(4) = subArrEnvelopeDetail(1)
            envelopeDetailY(4) = subArrEnvelopeDetail(2)
            envelopeDetailX(5) = subArrEnvelopeDetail(3)
            envelopeDetailY(5) = subArrEnvelopeDetail(4)
            ' Fourth Line detail
            subArrEnvelopeDetail = arrData(4).Split(";")
            envelopeDetailX(6) = subArrEnvelopeDetail(1)
            envelopeDetailY(6) = subArrEnvelopeDetail(2)
            envelopeDetailX(7) = subArrEnvelopeDetail(3)
            envelopeDetailY(7) = subArrEnvelopeDetail(4)

            ' These are the bounds of the eight endpoints. x and y are the lower-left corner,
            ' which is the negation of the offsets given to valEnvelopeDimForRectangle. For
            ' example, corners from -0.5 to 1.5 give l = 2 and x = -0.5.
            Dim minX As Double = envelopeDetailX(0)
            Dim minY As Double = envelopeDetailY(0)

            Dim maxX As Double = envelopeDetailX(0)
            Dim maxY As Double = envelopeDetailY(0)
            For index = 1 To 7
                If envelopeDetailX(index) < minX Then
                    minX = envelopeDetailX(index)
                End If
                If envelopeDetailX(index) > maxX Then
                    maxX = envelopeDetailX(index)
                End If
                If envelopeDetailY(index) < minY Then
                    minY = envelopeDetailY(index)
                End If
                If envelopeDetailY(index) > maxY Then
                    maxY = envelopeDetailY(index)
                End If
            Next
            l = maxX - minX
            h = maxY - minY
            x = minX
            y = minY
            result = True
        End If


        Return result
    End Function
    ''' <summary>
    ''' This method is used check whether component is solenoid valve or not
    ''' </summary>
    ''' <remarks></remarks>
    Public Function isSolenoidValve(ByVal ComponentType As String) As Boolean
        ' Both texts are lower-cased, so the match ignores case and matches anywhere in the type
        ' text.
        If ComponentType.ToLowerInvariant().Contains("Sol. Operated".ToLowerInvariant()) Then
            Return True
        ElseIf ComponentType.ToLowerInvariant().Contains("Proportional".ToLowerInvariant()) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ConvertEnvelopeDimensionFromEnglishToLocal(ByVal str As String) As String
        ' following function will convert Envelope Dimension from english to local.
        ' Envelope Dimension in english means.
        'Example. (i.e =  A;0.25;135.963420608341;153.946030931313;0;0;0;A;11.2249877495809;135.963420608341;135.963420608341;11.2249877495809;0;0;)
        Dim arrStr() As String
        Dim index As Integer
        Dim convertedEnvelopeString As String = ""

        ' Empty tokens, such as the one after a trailing ";", are dropped, so the result never
        ' ends with a separator.
        arrStr = str.Split(";")
        index = 0

        For i As Integer = 0 To arrStr.Length - 1

            If arrStr(i).Trim() <> String.Empty Then
                If convertedEnvelopeString = String.Empty Then
                    convertedEnvelopeString = ConvertToDoubleFromEnglishToLocal(arrStr(i))
                Else
                    convertedEnvelopeString = convertedEnvelopeString & ";" & ConvertToDoubleFromEnglishToLocal(arrStr(i))
                End If
            End If

        Next

        Return convertedEnvelopeString
    End Function

    Public Function ConvertToDoubleFromEnglishToLocal(ByVal StringValue As String) As String
        ' following function will convert Envelope string for example i.e = "97.3950722414646" value into double value

        Dim str As String
        StringValue = StringValue.Trim()

        If StringValue = String.Empty Then
            ' An empty token becomes "0". Text that IsNumeric rejects, such as the "A" and "L"
            ' markers, is returned unchanged.
            str = 0
        ElseIf IsNumeric(StringValue) Then
            str = String.Empty
            ' Tokens are parsed with "." as the decimal separator whatever the culture. Assigning
            ' the Double to a String then formats it in the current culture. For example, "97.395"
            ' becomes "97,395" where the comma is the decimal separator.
            Dim myNFI As New System.Globalization.NumberFormatInfo()
            myNFI.NumberDecimalSeparator = "."
            myNFI.NumberGroupSeparator = ","

            Try
                str = Convert.ToDouble(StringValue, myNFI)
                Return str
            Catch ex As Exception
                Return StringValue
            End Try
        Else
            str = StringValue
        End If

        Return str
    End Function
    ''' <summary>
    ''' This method is used to process service exception 
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ProcessServiceException(ByVal Ex As Exception) As Boolean
        ' The exception is handled by HyDrawException. True is returned whatever the outcome.
        Dim oHyDrawException As New HyDrawException
        oHyDrawException.ProcessServiceException(Ex, True)
        oHyDrawException = Nothing
        Return True
    End Function
    ''' <summary>
    ''' This method is used to process service exception of efast
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ProcessServiceExceptioneFAST(ByVal Ex As Exception) As Boolean
        ' This follows the same pattern through the eFAST handler and always returns True.
        Dim oHyDrawException As New HyDrawException
        oHyDrawException.ProcessServiceExceptioneFAST(Ex, True)
        oHyDrawException = Nothing
        Return True
    End Function
    ''' <summary>
    ''' This method is used to get manufacturer from quickmanifolds and set manufacturer arr is the isFootPrint flag is true otherwise only list of manufacturer with active sicv family
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetManufacturersFromServer(ByVal userName As String, _
    ByVal password As String, ByVal isFootPrint As Boolean, ByRef Manufacturer() As String) As Boolean
        ' Credentials are chosen in order: the arguments, then the stored QM settings, then the
        ' last ones given to a library lookup.
        If userName = String.Empty Or password = String.Empty Then
            Dim oUtility As New HyDrawCAD2021_Utility.CUtility
            userName = oUtility.QMUserName
            password = oUtility.QMPassword
            oUtility = Nothing
        End If
        If userName = String.Empty Or password = String.Empty Then
            ' The stored pair is used if either of its values is non-empty.
            If Not (oUserName = String.Empty) Or Not (oPwd = String.Empty) Then
                userName = oUserName
                password = oPwd
            End If
        End If
    End Function
    ''' <summary>
    ''' This method is used to get model families for specific manufacturer
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetModelFamilyForManufacturerFromServer(ByVal userName As String, _
    ByVal password As String, ByVal Manufacturer As String, ByVal isFootPrint As Boolean, _
    ByRef ModelFamilyArr() As String) As Boolean
        ' This uses the same credential fallback order as GetManufacturersFromServer.
        If userName = String.Empty Or password = String.Empty Then
            Dim oUtility As New HyDrawCAD2021_Utility.CUtility
            userName = oUtility.QMUserName
            password = oUtility.QMPassword
            oUtility = Nothing
        End If
        If userName = String.Empty Or password = String.Empty Then
            If Not (oUserName = String.Empty) Or Not (oPwd = String.Empty) Then
                userName = oUserName
                password = oPwd
            End If
        End If
    End Function
End Module

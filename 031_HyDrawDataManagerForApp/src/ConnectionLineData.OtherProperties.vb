' Stores and updates the per-line "other" property values and the mandatory fields of pipe, tube
' and hose lines, building SQL text by hand. AddPipeOrTubeOtherProperties writes one value into a
' table named "TableName" plus the property's internal name, creating that table first when
' CheckIfTableExists does not report it. IsNumericProperty and IsYesNoProperty pick the column
' type and how the value is written. The Update…Mandatory methods rewrite the PipesNTubes row for
' a LineID. Every numeric value goes through the same four-way choice on the current culture's
' decimal separator and MiscFunctions.UseSQLLibrary before SqlNumberText or CDbl turns it into a
' literal.
Option Strict Off
Option Explicit On


Imports RenneRo
Imports System.Globalization

Partial Public Class ConnectionLineData
    Implements System.IDisposable

    ''' <summary>
    ''' Always inserts and never checks for an existing row for LineID, so a second call for the
    ''' same line adds another row. The result is whatever TransactedCommandExicuteNonQuery returns
    ''' for the final INSERT.
    ''' </summary>
    Public Function AddPipeOrTubeOtherProperties(ByVal LineID As Integer, ByVal Value As String, ByVal PropInternalName As String)
        Dim sSQL As String
        ' The table exists, so only the INSERT is built; the column type chosen when the table was
        ' created is assumed to match what the property type checks below report.
        If CheckIfTableExists("TableName" + PropInternalName) Then

            If IsNumericProperty(PropInternalName) Then
                ' Comma culture with the SQL library in use: the comma becomes a dot so
                ' SqlNumberText can parse it invariantly. For example "3,5" becomes "3.5" and is
                ' inserted unquoted as 3.5.
                If CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," And MiscFunctions.UseSQLLibrary Then
                    Value = Value.Replace(",", ".")
                    sSQL = "Insert into TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" _
                    + CStr(LineID) + "," + SqlNumberText(Value) + ")"

                ElseIf CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
                    ' Comma culture without the SQL library: dots become commas so CDbl can parse
                    ' in the current culture. CStr then writes it back the same way, so "3.5"
                    ' becomes "3,5", then 3.5, then the quoted literal '3,5'. Non-numeric text
                    ' makes CDbl throw before any SQL runs.
                    Value = Value.Replace(".", ",")
                    ' An empty value cannot go through CDbl, so it is stored as Null instead.
                    If Value <> "" Then
                        sSQL = "Insert into TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" _
                        + CStr(LineID) + ",'" + CStr(CDbl(Value)) + "')"
                    Else
                        sSQL = "Insert into TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" _
                        + CStr(LineID) + ",Null)"
                    End If

                ElseIf CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "." And Value.Contains(",") Then
                    ' Dot culture but the value contains a comma, for example "1,5": it is stored
                    ' as quoted text with any single quotes doubled, not parsed as a number.
                    sSQL = "Insert into TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" _
                    + CStr(LineID) + ",'" + Value.Replace("'", "''") + "')"
                Else
                    ' Usual dot-culture path: "2.75" goes in unquoted, "" becomes Null and "abc"
                    ' becomes 'abc' (see SqlNumberText).
                    sSQL = "Insert into TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" _
                    + CStr(LineID) + "," + SqlNumberText(Value) + ")"
                End If
            ElseIf IsYesNoProperty(PropInternalName) Then
                ' The comparison is against the localized "Yes" resource, case-insensitive and
                ' trimmed. So if that resource is "Ja", "ja " maps to Yes, while the English "yes"
                ' maps to No.
                Dim bTrue As Boolean = oResManager.GetString("Yes").ToUpperInvariant = Value.Trim().ToUpperInvariant()
                If bTrue Then
                    Value = "Yes"
                Else
                    Value = "No"
                End If
                ' Yes or No is concatenated without quotes, so it reaches the database as a
                ' keyword and not as a string.
                sSQL = "Insert into TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" _
                   + CStr(LineID) + "," + Value + ")"
            Else
                ' Any other property type is stored as quoted text with single quotes doubled, so
                ' O'Brien becomes 'O''Brien'.
                sSQL = "Insert into TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" _
                + CStr(LineID) + ",'" + Value.Replace("'", "''") + "')"
            End If
        ElseIf IsNumericProperty(PropInternalName) Then
            ' The table is created with a LineID column and a DOUBLE value column, and it is
            ' executed right away so the INSERT built below has a table to go into.
            sSQL = "CREATE TABLE TableName" + PropInternalName + "(LineID " + _
            MiscFunctions.GetDataType("Number") + "," + PropInternalName + " " + MiscFunctions.GetDataType("DOUBLE") + ")"
            TransactedCommandExicuteNonQuery(sSQL)

            If CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," And MiscFunctions.UseSQLLibrary Then
                Value = Value.Replace(",", ".")
                sSQL = "Insert into TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" _
                + CStr(LineID) + "," + SqlNumberText(Value) + ")"
            ElseIf CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
                Value = Value.Replace(".", ",")
                If Value <> "" Then
                    sSQL = "Insert into TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" _
                    + CStr(LineID) + ",'" + CStr(CDbl(Value)) + "')"
                Else
                    sSQL = "Insert into TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" _
                    + CStr(LineID) + ",Null)"
                End If

            ElseIf CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "." And Value.Contains(",") Then
                sSQL = "Insert into TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" _
                + CStr(LineID) + ",'" + Value.Replace("'", "''") + "')"
            Else
                sSQL = "Insert into TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" _
                + CStr(LineID) + "," + SqlNumberText(Value) + ")"
            End If
        ElseIf IsYesNoProperty(PropInternalName) Then
            Dim bTrue As Boolean = oResManager.GetString("Yes").ToUpperInvariant = Value.Trim().ToUpperInvariant()
            If bTrue Then
                Value = "Yes"
            Else
                Value = "No"
            End If
            ' The Yes/No value has already been normalized at this point, and the column is
            ' created with the LOGICAL type.
            sSQL = "CREATE TABLE TableName" + PropInternalName + "(LineID " + _
            MiscFunctions.GetDataType("Number") + "," + PropInternalName + " " + MiscFunctions.GetDataType("LOGICAL") + ")"
            TransactedCommandExicuteNonQuery(sSQL)
            sSQL = "Insert into TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" _
               + CStr(LineID) + "," + Value + ")"


        Else
            ' Any other property gets a TEXT(50) value column.
            sSQL = "CREATE TABLE TableName" + PropInternalName + "(LineID " + _
            MiscFunctions.GetDataType("Number") + "," + PropInternalName + " " + MiscFunctions.GetDataType("TEXT(50)") + ")"
            TransactedCommandExicuteNonQuery(sSQL)
            sSQL = "Insert into TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" _
            + CStr(LineID) + ",'" + Value.Replace("'", "''") + "')"
        End If
        ' Only this final statement's result is returned; the result of any CREATE TABLE executed
        ' above is discarded.
        Return TransactedCommandExicuteNonQuery(sSQL)
    End Function
    ''' <summary>
    ''' Resolves the property's data type ID, turns it into a type name, and compares that name
    ''' case-insensitively with "Number", so "NUMBER" or "number" both return True.
    ''' </summary>
    Public Function IsNumericProperty(InternalName As String) As Boolean
        Dim sType As String = "Number"
        Dim DataTypeId As Integer = GetPropertyDataTypeID(InternalName)
        If mvarHyDrawGenData.GetPropertyTypeByID(DataTypeId).ToLower = sType.ToLower() Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same lookup as IsNumericProperty, but matches the type name "Yes/No".
    ''' </summary>
    Public Function IsYesNoProperty(InternalName As String) As Boolean
        Dim sType As String = "Yes/No"
        Dim DataTypeId As Integer = GetPropertyDataTypeID(InternalName)
        If mvarHyDrawGenData.GetPropertyTypeByID(DataTypeId).ToLower = sType.ToLower() Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Rewrites LineTypeID, MaterialID, RatedPressure and NominalSize on the PipesNTubes row for
    ''' LineID. LineType and Material are names that are resolved to IDs first, and RatedPressure
    ''' follows the same culture rules as AddPipeOrTubeOtherProperties.
    ''' </summary>
    Public Function UpdatePipeOrTubeMandatory(ByVal LineID As Integer, ByVal LineType As String _
                                               , ByVal Material As String, ByVal RatedPressure As String _
                                              , ByVal NominalSize As String)
        ' GetPTMaterialID's result is a String and is concatenated into the SET list unquoted.
        Dim lMaterial As String = GetPTMaterialID(Material)
        Dim lineTypeID As Integer = GetLineTypeID(LineType)
        Dim sSQL As String = String.Empty
        ' As in the insert path: "12,5" becomes "12.5" and is written unquoted.
        If CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," And MiscFunctions.UseSQLLibrary Then
            RatedPressure = RatedPressure.Replace(",", ".")

            sSQL = "Update " + "PipesNTubes" + " set LineTypeID = " + CStr(lineTypeID) + _
           ",MaterialID = " + lMaterial + ",RatedPressure =" + SqlNumberText(RatedPressure) + _
           ",NominalSize =" + MiscFunctions.AddQuotes(NominalSize) + ""

        ElseIf CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
            ' "12.5" becomes "12,5" and then the quoted '12,5' via CDbl and CStr; an empty
            ' pressure becomes Null in the branch below.
            RatedPressure = RatedPressure.Replace(".", ",")
            If RatedPressure <> "" Then
                sSQL = "Update " + "PipesNTubes" + " set LineTypeID = " + CStr(lineTypeID) + _
    ",MaterialID = " + lMaterial + ",RatedPressure ='" + CStr(CDbl(RatedPressure)) + "'" + _
    ",NominalSize =" + MiscFunctions.AddQuotes(NominalSize) + ""
            Else
                sSQL = "Update " + "PipesNTubes" + " set LineTypeID = " + CStr(lineTypeID) + _
    ",MaterialID = " + lMaterial + ",RatedPressure =Null" + _
    ",NominalSize =" + MiscFunctions.AddQuotes(NominalSize) + ""
            End If

        ElseIf CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "." And RatedPressure.Contains(",") Then
            sSQL = "Update " + "PipesNTubes" + " set LineTypeID = " + CStr(lineTypeID) + _
"," + "MaterialID" + " = " + lMaterial + ",RatedPressure ='" + RatedPressure.Replace("'", "''") + "'" + _
"," + "NominalSize" + " =" + MiscFunctions.AddQuotes(NominalSize) + ""
        Else
            sSQL = "Update " + "PipesNTubes" + " set LineTypeID = " + CStr(lineTypeID) + _
"," + "MaterialID" + " = " + lMaterial + ",RatedPressure =" + SqlNumberText(RatedPressure) + _
"," + "NominalSize" + " =" + MiscFunctions.AddQuotes(NominalSize) + ""
        End If
        ' Every branch above builds only the SET part, and the WHERE clause is added once here, so
        ' all the branches end up limited to the single LineID.
        sSQL = sSQL + " where LineID = " + CStr(LineID)
        Return TransactedCommandExicuteNonQuery(sSQL)


    End Function
    ''' <summary>
    ''' Same as UpdatePipeOrTubeMandatory, except MaterialID is left untouched; it also writes to
    ''' the PipesNTubes table.
    ''' </summary>
    Public Function UpdateHoseMandatory(ByVal LineID As Integer, ByVal LineType As String _
                                        , ByVal RatedPressure As String _
                                             , ByVal NominalSize As String)

        Dim lineTypeID As Integer = GetLineTypeID(LineType)
        Dim sSQL As String = String.Empty
        If CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," And MiscFunctions.UseSQLLibrary Then
            RatedPressure = RatedPressure.Replace(",", ".")

            sSQL = "Update " + "PipesNTubes" + " set LineTypeID = " + CStr(lineTypeID) + _
            ",RatedPressure =" + SqlNumberText(RatedPressure) + _
           ",NominalSize =" + MiscFunctions.AddQuotes(NominalSize) + ""

        ElseIf CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
            RatedPressure = RatedPressure.Replace(".", ",")
            If RatedPressure <> "" Then
                sSQL = "Update " + "PipesNTubes" + " set LineTypeID = " + CStr(lineTypeID) + _
     ",RatedPressure ='" + CStr(CDbl(RatedPressure)) + "'" + _
    ",NominalSize =" + MiscFunctions.AddQuotes(NominalSize) + ""
            Else
                sSQL = "Update " + "PipesNTubes" + " set LineTypeID = " + CStr(lineTypeID) + _
     ",RatedPressure =Null" + _
    ",NominalSize =" + MiscFunctions.AddQuotes(NominalSize) + ""
            End If

        ElseIf CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "." And RatedPressure.Contains(",") Then
            sSQL = "Update " + "PipesNTubes" + " set LineTypeID = " + CStr(lineTypeID) + _
",RatedPressure ='" + RatedPressure.Replace("'", "''") + "'" + _
"," + "NominalSize" + " =" + MiscFunctions.AddQuotes(NominalSize) + ""
        Else
            sSQL = "Update " + "PipesNTubes" + " set LineTypeID = " + CStr(lineTypeID) + _
",RatedPressure =" + SqlNumberText(RatedPressure) + _
"," + "NominalSize" + " =" + MiscFunctions.AddQuotes(NominalSize) + ""
        End If
        sSQL = sSQL + " where LineID = " + CStr(LineID)
        Return TransactedCommandExicuteNonQuery(sSQL)


    End Function
    ''' <summary>
    ''' Turns text into a SQL numeric literal. Nothing, empty or blank text gives Null. Text that
    ''' parses as an invariant-culture float is returned unchanged. Anything else is quoted with
    ''' single quotes doubled, so "1,000" (thousands separators are not part of NumberStyles.Float)
    ''' becomes '1,000'.
    ''' </summary>
    Private Function SqlNumberText(ByVal Text As String) As String
        Dim dNumber As Double
        If Text Is Nothing OrElse Text.Trim() = "" Then
            Return "Null"
        End If
        ' The original text is returned, not the parsed Double reformatted, so " 2.5" keeps its
        ' leading space.
        If Double.TryParse(Text, NumberStyles.Float, CultureInfo.InvariantCulture, dNumber) Then
            Return Text
        End If
        Return "'" + Text.Replace("'", "''") + "'"
    End Function
End Class

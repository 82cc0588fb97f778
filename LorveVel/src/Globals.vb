Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports TalroVel.MiForms.Designer.Resources
Imports System.Xml.Serialization
Imports System.Xml
Imports System.IO
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports TalroVel.MiForms
Imports TalroVel.MiForms.Storage

''' <summary>
''' Module fields are process-wide shared state; nothing here synchronizes access to them.
''' </summary>
Module Globals
    Public _License As License ' Application license object
    Public POD As Boolean = False
    Public dprefs As DrawingPrefs
    Public dstyles As ArrayList
    Public g_spell As SpellChecker

    Public FeatureLevel As LicenseLevel = LicenseLevel.Standard 'Field or feature level

    Public DisabledKeys As New List(Of Integer)()

    ''' <summary>
    ''' These style snapshots are value types; the ByRef parameters in the Save methods are what let
    ''' them fill the caller's copy.
    ''' </summary>
    <Serializable()>
    Public Structure FontProp
        Dim Color As UInteger
        Dim Bold As Boolean
        Dim Italic As Boolean
        Dim Name As String
        Dim Size As Integer
        Dim Strikethrough As Boolean
        Dim Underline As Boolean
    End Structure


    <Serializable()>
    Public Structure LineProp
        Dim HasLine As Boolean
        Dim Color As UInteger
        Dim DashPattern As String
        Dim DashStyle As POLARDRAW20Lib.polLineDash
        Dim Width As Integer
    End Structure

    <Serializable()>
    Public Structure ShadowProp
        Dim Color As UInteger
        Dim OffsetX As Integer
        Dim OffsetY As Integer
        Dim HasShadow As Boolean
    End Structure

    <Serializable()>
    Public Structure FillProp
        Dim IsFilled As Boolean
        Dim BackColor As UInteger
        Dim Color As UInteger
        Dim GradientAngle As Integer
        Dim Pattern As POLARDRAW20Lib.polPatterns
        Dim RotateGradient As Boolean
        Dim Texture As POLARDRAW20Lib.polTextures
        Dim Type As POLARDRAW20Lib.polFillType
    End Structure

    Public FieldNameMask As String = "AXXXXXXXXXXXXXXXXXXXXXXXXXXXXX"

    Public NonPrintableColor As Color = Color.DeepPink
    Public BlackColor As Color = Color.Black
    Public WhiteColor As Color = Color.White

    Public PrefillDelimiter As String = "MIFORMSPREFILL_DO_NOT_ALTER_UNDER_PENALTY_OF_NOT_WORKING"
    Public AcrobatPrintDriverName As String = If(Environment.OSVersion.Platform = PlatformID.Win32NT, "Adobe PDF", "Adobe_PDF") ' CUPS queue names have no spaces

    Public Const SchemaUnboundedValue As Double = 7.922816251426434E+28
    Public Const TwipsPerPoint As Integer = 20

    Public Enum PageType
        FirstPage = 0
    End Enum
    Public Logger As Logger

    Public Function GetHelpFile() As String
        Return Path.Combine(Application.StartupPath, rm.GetBrandedString("CHM_File"))
    End Function

    ''' <summary>
    ''' Logger must be assigned before the first call; otherwise LogMessage throws
    ''' NullReferenceException after the console line is written.
    ''' </summary>
    Sub LogLine(s As String)
        Console.WriteLine(s)
        Logger.LogMessage(s)
    End Sub

    'HELPER FUNCTIONS TO SERIALIZE OBJECT TO XML STRING OR XML STRING TO OBJECT
    Function ObjectToXMLString([Object] As Object, Optional xtratypes() As System.Type = Nothing) As String
        ' The serializer is built from the runtime type, so XMLStringToObject needs that same type
        ' and the same xtratypes to read the result back. xtratypes lists derived types held in
        ' members declared as a base type. A Nothing object throws at GetType.
        Dim ms As New MemoryStream()

        Dim xmlserializer As XmlSerializer

        If xtratypes Is Nothing Then
            xmlserializer = New XmlSerializer([Object].GetType())
        Else
            xmlserializer = New XmlSerializer([Object].GetType(), xtratypes)
        End If

        xmlserializer.Serialize(ms, [Object])
        Dim sString As String = System.Text.Encoding.UTF8.GetString(ms.ToArray())
        Return sString
    End Function

    Function XMLStringToObject(XMLString As String, Type As System.Type, Optional xtratypes() As System.Type = Nothing) As Object
        Dim xmlserializer As XmlSerializer

        If (xtratypes Is Nothing) Then
            xmlserializer = New XmlSerializer(Type)
        Else
            xmlserializer = New XmlSerializer(Type, xtratypes)
        End If

        ' Loading into an XmlDocument first means malformed input throws XmlException here, before
        ' the serializer runs.
        Dim doc As New XmlDocument
        doc.LoadXml(XMLString)
        Dim ms As New MemoryStream()
        doc.Save(ms)
        Dim buf(CInt(ms.Length - 1)) As Byte
        ms.Read(buf, 0, CInt(ms.Length))
        ' Save leaves the stream at its end; without this rewind Deserialize would find no
        ' document.
        ms.Position = 0
        Dim Action = xmlserializer.Deserialize(ms)

        Return Action
    End Function

    ''' <summary>
    ''' Rebuilds a drive-letter path one component at a time from Dir results, e.g. C:\PROGRA~1\APP
    ''' becomes C:\Program Files\App.
    ''' </summary>
    Public Function GetLongName(strShortName As String) As String
        ' Given a file or directory short name, return full name
        Dim strResult As String
        Dim lPos As Integer
        Dim strNext As String
        Dim strTempName As String
        Dim strWorking As String

        ' Intialize return string
        strResult = ""
        ' Short names and drive letters are Windows things.
        If Path.DirectorySeparatorChar <> "\"c Then Return strShortName

        ' Initialize working name and make sure it ends with '\'
        strWorking = strShortName & "\"

        ' Echo all entries parsed so far, returning if a Dir() fails
        lPos = InStr(4, strWorking, "\")
        ' The search starts at position 4 to pass the backslash of the drive root, so the first
        ' prefix given to Dir is a full first-level path.
        Do While lPos
            strTempName = Left$(strWorking, lPos - 1)
            ' Hidden, system and directory attributes are included so folders and hidden entries
            ' match, not only ordinary files.
            strNext = Dir(strTempName, vbHidden Or vbSystem Or vbDirectory)
            ' If any component is not found, the input is returned unchanged rather than a partial
            ' result.
            If strNext = "" Then
                GetLongName = strShortName
                Exit Function
            End If
            strResult = strResult & "\" & strNext
            lPos = InStr(lPos + 1, strWorking, "\")
        Loop

        ' Left$(strWorking, 2) restores the drive letter and colon.
        GetLongName = Left$(strWorking, 2) & strResult

    End Function

    Public Sub SaveLine(ByRef s As POLARDRAW20Lib.Shape, ByRef lp As LineProp)
        lp.HasLine = s.HasLine
        With s.Line
            lp.Color = .Color
            If .DashPattern Is Nothing Then
                lp.DashPattern = Nothing
            Else
                lp.DashPattern = .DashPattern
            End If
            lp.DashStyle = .DashStyle
            lp.Width = .Width
        End With
    End Sub

    Public Sub RestoreLine(ByRef lp As LineProp, ByRef s As POLARDRAW20Lib.Shape)
        s.HasLine = lp.HasLine
        With s.Line
            .Color = lp.Color
            ' A Nothing pattern leaves the shape's current dash pattern in place instead of
            ' clearing it.
            If lp.DashPattern Is Nothing Then
            Else
                .DashPattern = lp.DashPattern
            End If
            .DashStyle = lp.DashStyle
            .Width = lp.Width
        End With
    End Sub

    Public Sub SaveFill(ByRef s As POLARDRAW20Lib.Shape, ByRef fp As FillProp)
        fp.IsFilled = s.IsFilled
        With s.Fill
            fp.BackColor = .BackColor
            fp.Color = .Color
            fp.GradientAngle = .GradientAngle
            fp.Pattern = .Pattern
            fp.RotateGradient = .RotateGradient
            fp.Texture = .Texture
            fp.Type = .Type
        End With
    End Sub

    Public Sub RestoreFill(ByRef fp As FillProp, ByRef s As POLARDRAW20Lib.Shape)
        s.IsFilled = fp.IsFilled
        With s.Fill
            .BackColor = fp.BackColor
            .Color = fp.Color
            .GradientAngle = fp.GradientAngle
            ' Pattern and texture are applied only when positive, so a saved zero keeps whatever
            ' the shape already has.
            If fp.Pattern > 0 Then .Pattern = fp.Pattern
            .RotateGradient = fp.RotateGradient
            If fp.Texture > 0 Then .Texture = fp.Texture
            .Type = fp.Type
        End With
    End Sub

    Public Sub SaveFont(ByRef s As POLARDRAW20Lib.Shape, ByRef fp As FontProp)
        ' Font color is saved from, and restored to, Fill.Color rather than a font property.
        ' SaveFont and RestoreFont must stay paired.
        fp.Color = s.Fill.Color
        With s.Text.Font
            fp.Bold = .Bold
            fp.Italic = .Italic
            fp.Name = .Name
            fp.Size = .Size
            fp.Strikethrough = .Strikethrough
            fp.Underline = .Underline
        End With
    End Sub

    Public Sub RestoreFont(ByRef fp As FontProp, ByRef s As POLARDRAW20Lib.Shape)
        'corrects a problem in which a font for an already existing field is NULL and if user checks a field 
        'property and then attempts to modify the click here to fix it text modifcation to that property. It 
        'resulted in the change not being saved when AftermodifyShape is reached. if fp.size is 0 then the 
        'data for the existing field has been damaged, usually after network content transfer and the size is 0 rather 
        'than the original null
        If fp.Size = 0 Then Return
        With s.Text.Font
            .Bold = fp.Bold
            .Italic = fp.Italic
            .Name = fp.Name
            .Size = (fp.Size)
            .Strikethrough = fp.Strikethrough
            .Underline = fp.Underline
        End With
        ' This line is reached only when Size is nonzero, so a zero-size font also leaves the
        ' color unrestored.
        s.Fill.Color = fp.Color
    End Sub

    Public Sub SaveShadow(ByRef s As POLARDRAW20Lib.Shape, ByRef sp As ShadowProp)
        sp.HasShadow = s.HasShadow
        With s.Shadow
            sp.Color = .Color
            sp.OffsetX = .OffsetX
            sp.OffsetY = .OffsetY
        End With
    End Sub

    Public Sub RestoreShadow(ByRef sp As ShadowProp, ByRef s As POLARDRAW20Lib.Shape)
        s.HasShadow = sp.HasShadow
        ' Color and offsets are written only when the shadow is on; a disabled shadow keeps the
        ' shape's existing shadow settings.
        If sp.HasShadow Then
            With s.Shadow
                .Color = sp.Color
                .OffsetX = sp.OffsetX
                .OffsetY = sp.OffsetY
            End With
        End If
    End Sub

    ''' <summary>
    ''' The geometry file sits under the common application data folder. See GetGeometry for its
    ''' format.
    ''' </summary>
    Function GetCTGeometry(strName As String, ByRef w As Integer, ByRef h As Integer, ByRef inset As Integer) As Boolean
        Dim strFilename As String
        strFilename = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & rm.GetString("CTextType_FileName")

        Return GetGeometry(strFilename, strName, w, h, inset)
    End Function

    Function GetCBGeometry(strName As String, ByRef w As Integer, ByRef h As Integer, ByRef inset As Integer) As Boolean
        Dim strFilename As String
        strFilename = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & rm.GetString("CheckboxType_FileName")

        Return GetGeometry(strFilename, strName, w, h, inset)
    End Function

    ''' <summary>
    ''' On the first line whose name matches, sets w, h and inset and returns True. Otherwise leaves
    ''' them untouched and returns False. A missing file throws from File.OpenText, and a
    ''' non-numeric value throws from CInt.
    ''' </summary>
    Function GetGeometry(strFilename As String, strName As String, ByRef w As Integer, ByRef h As Integer, ByRef inset As Integer) As Boolean
        Dim sin As StreamReader
        Dim strLine As String
        Dim aryFields() As String

        ' Open text files (one for each line type) existing in the CB
        ' Read in control type geometry
        sin = File.OpenText(strFilename)

        ' Read every line (a separate type geometry)
        strLine = sin.ReadLine()

        ' Lines without exactly four tab-separated fields (the name and three numbers) are
        ' skipped.
        Do While Not strLine Is Nothing

            ' strLine contains name followed by 4 values separated by tabs
            aryFields = strLine.Split(Chr(9))

            ' Values ordered as name width height inset
            If aryFields.Length = 4 Then
                ' search the text file for the name of the control type
                If aryFields(0) = strName Then

                    ' on match
                    w = CInt(aryFields(1))
                    h = CInt(aryFields(2))
                    inset = CInt(aryFields(3))

                    sin.Close()
                    Return True

                End If
            End If
            strLine = sin.ReadLine()

        Loop

        sin.Close()

        Return False

    End Function

    ''' <summary>
    ''' After each failure, including the last, this sleeps 100 ms times the attempt number: up to
    ''' 1.5 s with the default 5 tries. Returns Nothing when every try fails or when nRetries is
    ''' below 1.
    ''' </summary>
    Function SafeGetClipboardObject(Optional nRetries As Integer = 5) As IDataObject
        Dim oClipboard As IDataObject = Nothing

        'It appears the clipboard operations are quite "slippery" and sometimes appear not to be available.  Therefore
        'lets try this operation a few times before assuming the clipboard is corrupt or will never be available.
        For i As Integer = 1 To nRetries
            Try
                oClipboard = Clipboard.GetDataObject()
                Return oClipboard
            Catch e As Exception
                LogLine("could not get clipboard object (try " & i & " of " & nRetries & ")")
                Threading.Thread.Sleep(100 * i)
            End Try
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Releases a COM object; an automation stand-in that is a plain managed object needs none.
    ''' </summary>
    Public Sub ReleaseComObject(ByVal xobj As Object)
        If xobj IsNot Nothing AndAlso Marshal.IsComObject(xobj) Then Marshal.ReleaseComObject(xobj)
    End Sub

    ''' <summary>
    ''' Uses the same back-off as SafeGetClipboardObject. After the last failure it returns without
    ''' raising, so the caller cannot tell the set failed. bCopy True keeps the data on the
    ''' clipboard after the application exits.
    ''' </summary>
    Public Sub SafeSetClipboardObject(xobj As Object, Optional bCopy As Boolean = False, Optional nRetries As Integer = 5)
        For i As Integer = 1 To nRetries
            Try
                Clipboard.SetDataObject(xobj, bCopy)
                Return
            Catch e As Exception
                LogLine("could not set clipboard object (try " & i & " of " & nRetries & ")")
                Threading.Thread.Sleep(100 * i)
            End Try
        Next
    End Sub

    Public Class rm
        Public Shared Function GetString(strMessage As String) As String
            Return Messages.Get(strMessage)
        End Function

        Public Shared Function GetBrandedBitmap(strImage As String) As System.Drawing.Bitmap
            Return Branding.GetBitmap(strImage)
        End Function

        Public Shared Function GetBrandedIcon(strName As String) As System.Drawing.Icon
            Return Branding.GetIcon(strName)
        End Function

        Public Shared Function GetBrandedString(strMessage As String) As String
            Return Branding.Get(strMessage)
        End Function

    End Class

    ''' <summary>
    ''' The caption comes from branding, so the box shows the current brand's product name.
    ''' </summary>
    Public Function MFDMsgBox(strMessage As String, Optional style As MsgBoxStyle = MsgBoxStyle.OkOnly) As MsgBoxResult
        Return MsgBox(strMessage, style, rm.GetBrandedString("ProductName"))
    End Function

    Public Function MFDMsgBox(strMessage As String, style As MsgBoxStyle, caption As String) As MsgBoxResult
        Return MsgBox(strMessage, style, caption)
    End Function

End Module

''' <summary>
''' Holds a table of translated interface strings loaded from an XML file and applies them to
''' Windows Forms controls, grids and menus. The constructor fills the private Texts array with one
''' clsTextElement per Text element, each with five language slots. Getmsg looks up an id in the
''' current Language; on a miss it appends a new entry flagged isNew that carries the caller's
''' default. The SetLanguage routines walk control trees and menu item trees, build dotted ids from
''' control names, and pass each current text through Getmsg. WriteTexts writes the whole table,
''' including entries added by missed lookups, back to the file name given to the constructor.
''' </summary>
Public Class clsText
    Public Enum e_Language As Integer
        en = 0
        de = 1
        fr = 2
        it = 3
        es = 4
        pt = 5
        gr = 6
        tr = 7
    End Enum

    ''' <summary>
    ''' Public backing field for Language, and either can be set. Getmsg uses its integer value
    ''' directly as an index into each entry's text array.
    ''' </summary>
    Public vLanguage As e_Language
    Public Property Language() As e_Language
        Get
            Return vLanguage
        End Get
        Set(ByVal L As e_Language)
            vLanguage = L
        End Set
    End Property

    ''' <summary>
    ''' Number of language slots in each entry. The constructor sizes text() with it and fills
    ''' indexes 0 to 4 from the en, de, fr, it and es attributes.
    ''' </summary>
    Const NbLng As Integer = 5
    ''' <summary>
    ''' An upper bound of -1 gives a zero-length array, so Getmsg and WriteTexts can loop over it
    ''' even when no file was loaded.
    ''' </summary>
    Private Texts(-1) As clsTextElement
    Private vFileName_Text As String

    ''' <summary>
    ''' Changes the formatting culture and the UI culture together. Only en, de and fr get their own
    ''' culture; any other value, including it and es, falls back to en-US. vLanguage is not changed
    ''' here, so Getmsg keeps using whatever Language holds.
    ''' </summary>
    Public Sub SwitchApplicationLanguage(ByVal L As e_Language)
        Select Case L
            Case e_Language.en
                My.Application.ChangeCulture("en-US")
                My.Application.ChangeUICulture("en-US")
            Case e_Language.de
                My.Application.ChangeCulture("de-DE")
                My.Application.ChangeUICulture("de-DE")
            Case e_Language.fr
                My.Application.ChangeCulture("fr-FR")
                My.Application.ChangeUICulture("fr-FR")
            Case Else
                My.Application.ChangeCulture("en-US")
                My.Application.ChangeUICulture("en-US")
        End Select

    End Sub
    ''' <summary>
    ''' The file name is kept for WriteTexts even when the file does not exist. In that case Texts
    ''' stays empty, and each Getmsg call returns its default and records a new entry.
    ''' </summary>
    Public Sub New(ByVal FileName_Text As String)
        vFileName_Text = FileName_Text
        With My.Computer.FileSystem
            If .FileExists(vFileName_Text) Then
                Dim aXml As String = .ReadAllText(vFileName_Text)
                Dim aPath As String
                aPath = "IOLINK_Device_Tool_Texts"

                'Attributes
                Dim xsi As String = xLib.XmlGetValue(aXml, aPath, "xmlns:xsi")
                Dim xmlns As String = xLib.XmlGetValue(aXml, aPath, "xmlns")
                Dim xsiSchemaLocation As String = xLib.XmlGetValue(aXml, aPath, "xsi:schemaLocation")

                'DocumentInfo
                aPath = "IOLINK_Device_Tool_Texts\DocumentInfo"
                Dim Version As String = xLib.XmlGetValue(aXml, aPath, "version")
                Dim Copyright As String = xLib.XmlGetValue(aXml, aPath, "copyright")

                'ProgramInfo
                aPath = "IOLINK_Device_Tool_Texts\ProgramInfo"
                Dim version2 As String = xLib.XmlGetValue(aXml, aPath, "version")


                'Texts
                '    <Texts>
                '        <Text textId="EDITOR_DETAIL_ACQUISITION_RUBBISH" en="some" de="Einige" fr="Peu" it="Manco" es="peu"/>
                '        <Text textId="EDITOR_DETAIL_REJECTED_SINGLY" en="indvivual" de="einzeln" fr="Dechet individuel" it="individuale" es="singular"/>
                '        <Text textId="EDITOR_DETAIL_REJECTED_WHOLE" en="whole batch" de="ganze Sendung" fr="Lot complet" it="Lotto completo" es="lote complet"/>
                '    </Texts>
                aPath = "IOLINK_Device_Tool_Texts\Texts\Text"
                ' The element count sets the array size. Each element is then addressed by its
                ' zero-based index in parentheses, e.g. the third Text element is read from the
                ' path ending in Text(2).
                Dim NbTexts As Integer = xLib.XmlGetNumberOfElements(aXml, aPath)
                ReDim Texts(NbTexts - 1)
                For i As Integer = 0 To NbTexts - 1
                    Dim aPath2 As String = aPath & "(" & i & ")"
                    Texts(i) = New clsTextElement
                    ReDim Texts(i).text(NbLng - 1)
                    Texts(i).textId = xLib.XmlGetValue(aXml, aPath2, "textId")
                    ' excluded is True only when the returned string is exactly True; any other
                    ' value gives False.
                    Texts(i).excluded = (xLib.XmlGetValue(aXml, aPath2, "excluded") = "True")
                    Texts(i).defaultText = xLib.XmlGetValue(aXml, aPath2, "default")
                    Texts(i).text(0) = xLib.XmlGetValue(aXml, aPath2, "en")
                    Texts(i).text(1) = xLib.XmlGetValue(aXml, aPath2, "de")
                    Texts(i).text(2) = xLib.XmlGetValue(aXml, aPath2, "fr")
                    Texts(i).text(3) = xLib.XmlGetValue(aXml, aPath2, "it")
                    Texts(i).text(4) = xLib.XmlGetValue(aXml, aPath2, "es")
                Next
            End If
        End With

    End Sub

    Public Sub WriteTexts()
        Dim aEnc As New System.Text.UTF8Encoding
        Dim aXmlWriter As System.Xml.XmlTextWriter
        Try
            ' Creating the writer opens the file for overwriting. If that throws, a message box is
            ' shown and nothing is written, and the in-memory table is left as it was.
            aXmlWriter = New System.Xml.XmlTextWriter(vFileName_Text, aEnc)
        Catch
            MsgBox("Error Write Ini: Not enough rights. You have to be Main User or Administrator", MsgBoxStyle.Critical)
            Exit Sub
        End Try

        With aXmlWriter
            .Formatting = System.Xml.Formatting.Indented
            .Indentation = 4
            .WriteStartDocument()
            .WriteStartElement("IOLINK_Device_Tool_Texts")
            ' The header attributes written here are fixed constants, not the values the
            ' constructor read from the file.
            .WriteAttributeString("xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance")
            .WriteAttributeString("xmlns", "http://www.vendor.example/IOLDT/2013/09")
            .WriteAttributeString("xsi:schemaLocation", "http://www.vendor.example/IOLDT/2013/09 Vendor IO-Link Device Tool - Texts.xsd")
            .WriteStartElement("DocumentInfo")
            .WriteAttributeString("version", "4.0")
            .WriteAttributeString("copyright", "Vendor GmbH")
            .WriteEndElement()
            .WriteStartElement("ProgramInfo")
            .WriteAttributeString("version", My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build)
            .WriteEndElement()
            .WriteStartElement("Texts")
            For i As Integer = 0 To Texts.Length - 1
                .WriteStartElement("Text")
                .WriteAttributeString("textId", Texts(i).textId)
                ' textId and default are always written. isNew and excluded are written only when
                ' true, and each language only when it is non-empty, so an empty translation is
                ' left out of the file.
                .WriteAttributeString("default", Texts(i).defaultText)
                If Texts(i).isNew Then .WriteAttributeString("isNew", Texts(i).isNew.ToString)
                If Texts(i).excluded Then .WriteAttributeString("excluded", Texts(i).excluded.ToString)
                If Texts(i).text(0) <> "" Then .WriteAttributeString("en", Texts(i).text(0))
                If Texts(i).text(1) <> "" Then .WriteAttributeString("de", Texts(i).text(1))
                If Texts(i).text(2) <> "" Then .WriteAttributeString("fr", Texts(i).text(2))
                If Texts(i).text(3) <> "" Then .WriteAttributeString("it", Texts(i).text(3))
                If Texts(i).text(4) <> "" Then .WriteAttributeString("es", Texts(i).text(4))
                .WriteEndElement()
            Next
            ' Closes Texts and then the root element before Close, which also closes the
            ' underlying file.
            .WriteEndElement()
            .WriteEndElement()
            .Close()
        End With

        aXmlWriter = Nothing

        ' Runs only after the writer is closed, so the file is complete when FullControlFile
        ' receives its name.
        FullControlFile(vFileName_Text)
    End Sub


    ''' <summary>
    ''' Linear search over all entries. The first matching id wins, so a duplicate id later in the
    ''' file is never returned.
    ''' </summary>
    Public Function Getmsg(ByVal TextId As String, ByVal DefaultText As String) As String
        For i As Integer = 0 To Texts.Length - 1
            If Texts(i).textId = TextId Then
                ' An empty result tells the SetLanguage callers to leave the control's current
                ' text unchanged.
                If Texts(i).excluded = True Then Return ""
                ' vLanguage is used directly as the slot index. Slots 0 to 4 are filled in the
                ' same order as e_Language en to es; pt, gr and tr have no slot. The fallback
                ' order is the chosen language, then English, then the default text.
                If vLanguage < NbLng AndAlso Texts(i).text(vLanguage) <> "" Then
                    Return Texts(i).text(vLanguage)
                ElseIf Texts(i).text(0) <> "" Then
                    Return Texts(i).text(0)
                Else
                    Return Texts(i).defaultText
                End If
            End If
        Next

        ' No match, so the array grows by one. With Length 3, ReDim Preserve to upper bound 3
        ' gives four entries. The new entry keeps the id, so a later call finds it and returns its
        ' defaultText, and WriteTexts saves it.
        ReDim Preserve Texts(Texts.Length)
        Texts(Texts.Length - 1) = New clsTextElement
        Texts(Texts.Length - 1).textId = TextId
        Texts(Texts.Length - 1).defaultText = DefaultText
        Texts(Texts.Length - 1).isNew = True
        ' The five slots hold Nothing, which VB compares as equal to an empty string. Getmsg
        ' therefore falls through to defaultText, and WriteTexts omits the language attributes.
        ReDim Texts(Texts.Length - 1).text(4)
        Return DefaultText
    End Function

    ''' <summary>
    ''' One row of the table: the id, a fallback text, one string per language slot, and two flags
    ''' that WriteTexts writes only when they are true.
    ''' </summary>
    Private Class clsTextElement
        Public textId As String = ""
        Public defaultText As String = ""
        Public text() As String
        Public isNew As Boolean = False
        Public excluded As Boolean = False
    End Class

    ''' <summary>
    ''' The container's own Name becomes the root of every id, e.g. a button btnOk on frmMain is
    ''' looked up as frmMain.btnOk.text.
    ''' </summary>
    Public Sub SetLanguage(ByRef Container As Windows.Forms.Control)
        SetLanguageControl(Container, Container.Name)
    End Sub

    Private Sub SetLanguageControl(ByRef Container As Windows.Forms.Control, ByVal Prefix As String)
        Dim Id As String
        Dim Txt As String
        Dim NewTxt As String

        'Texte der Container einsetzen
        Id = Prefix & ".text"
        ' Only a non-empty current text is looked up, so blank controls never add entries to the
        ' table.
        Txt = Container.Text
        If Txt <> "" Then
            NewTxt = Getmsg(Id, Txt)
            If NewTxt <> "" Then Container.Text = NewTxt
        End If


        Dim TB As Windows.Forms.Control
        Dim TBName As String
        Dim aMS As Windows.Forms.MenuStrip

        ' TypeName returns the exact class name, so a class derived from MenuStrip or DataGridView
        ' gets no item or column translation here.
        If TypeName(Container) = "MenuStrip" Then
            aMS = CType(Container, Windows.Forms.MenuStrip)
            SetLanguageMenuStrip(aMS, Prefix)
        End If

        Dim TDGV As Windows.Forms.DataGridView
        If TypeName(Container) = "DataGridView" Then
            TDGV = CType(Container, Windows.Forms.DataGridView)
            SetLanguageDataGridView(TDGV, Prefix)
        End If

        ' Text-entry controls and their children are skipped. A child without a Name is keyed by
        ' its type name, so two unnamed siblings of the same type share one id.
        For Each TB In Container.Controls
            If TypeName(TB) = "TextBox" Or TypeName(TB) = "ComboBox" Or TypeName(TB) = "ToolStripComboBoxControl" Then
                'Textbox u.Ä. -> Ignorieren
            Else
                If TB.Name <> "" Then
                    TBName = Prefix & "." & TB.Name
                Else
                    TBName = Prefix & "." & TypeName(TB)
                End If
                ' The control at frmMain.TC is not recursed into, so neither its own text nor
                ' anything under it is translated.
                If TBName = "frmMain.TC" Then
                    'Restrict : nothing
                Else
                    SetLanguageControl(TB, TBName)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Top-level items get the id Prefix.ItemName.text. Only ToolStripMenuItem entries are handled,
    ''' so other item types and anything below them are passed over.
    ''' </summary>
    Private Sub SetLanguageMenuStrip(ByRef MS As Windows.Forms.MenuStrip, ByVal Prefix As String)
        Dim o As Object
        Dim Id, Txt, NewTxt As String
        Dim aTSI As Windows.Forms.ToolStripMenuItem
        For Each o In MS.Items
            If TypeName(o) = "ToolStripMenuItem" Then
                aTSI = CType(o, Windows.Forms.ToolStripMenuItem)

                Id = Prefix & "." & aTSI.Name & ".text"
                Txt = aTSI.Text
                If Txt <> "" Then
                    NewTxt = Getmsg(Id, Txt)
                    If NewTxt <> "" Then aTSI.Text = NewTxt
                End If

                Dim oo As Object
                Dim bTSI As Windows.Forms.ToolStripMenuItem
                For Each oo In aTSI.DropDownItems
                    If TypeName(oo) = "ToolStripMenuItem" Then
                        bTSI = CType(oo, Windows.Forms.ToolStripMenuItem)
                        SetLanguageToolStripItem(bTSI, Prefix & "." & aTSI.Name)
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Recursive. Each level appends its parent's Name, e.g. Save under File in menu MS on frmMain
    ''' gets frmMain.MS.File.Save.text.
    ''' </summary>
    Private Sub SetLanguageToolStripItem(ByRef TSI As Windows.Forms.ToolStripMenuItem, ByVal Prefix As String)
        Dim Id, Txt, NewTxt As String
        Id = Prefix & "." & TSI.Name & ".text"
        Txt = TSI.Text
        If Txt <> "" Then
            NewTxt = Getmsg(Id, Txt)
            If NewTxt <> "" Then TSI.Text = NewTxt
        End If

        Dim o As Object
        Dim cTSI As Windows.Forms.ToolStripMenuItem
        For Each o In TSI.DropDownItems
            If TypeName(o) = "ToolStripMenuItem" Then
                cTSI = CType(o, Windows.Forms.ToolStripMenuItem)
                SetLanguageToolStripItem(cTSI, Prefix & "." & TSI.Name)
            End If
        Next
    End Sub

    Private Sub SetLanguageDataGridView(ByRef DGV As Windows.Forms.DataGridView, ByVal Prefix As String)
        Dim ColumnId, Txt, NewTxt As String
        For Each aC As Windows.Forms.DataGridViewColumn In DGV.Columns
            ' Headers are keyed by column position, not name, e.g. the third column of grid dgv on
            ' frmMain uses frmMain.dgv.ColumnHeaderText2. Changing the column order changes which
            ' id each header uses.
            ColumnId = Prefix & ".ColumnHeaderText" & aC.Index.ToString
            Txt = aC.HeaderText
            If Txt <> "" Then
                NewTxt = Getmsg(ColumnId, Txt)
                If NewTxt <> "" Then aC.HeaderText = NewTxt
            End If
        Next
    End Sub

    ''' <summary>
    ''' Context menus are not reached through Controls, so they are translated here on their own.
    ''' Their ids start with ContainerName.MenuName.
    ''' </summary>
    Public Sub SetLanguageCMS(ByRef Container As Windows.Forms.Control, ByRef CMS As Windows.Forms.ContextMenuStrip)
        SetLanguageContextMenuStrip(CMS, Container.Name & "." & CMS.Name)

    End Sub
    ''' <summary>
    ''' Follows the same steps as SetLanguageMenuStrip, applied to the items of a ContextMenuStrip.
    ''' </summary>
    Private Sub SetLanguageContextMenuStrip(ByRef MS As Windows.Forms.ContextMenuStrip, ByVal Prefix As String)
        Dim o As Object
        Dim Id, Txt, NewTxt As String
        Dim aTSI As Windows.Forms.ToolStripMenuItem
        For Each o In MS.Items
            If TypeName(o) = "ToolStripMenuItem" Then
                aTSI = CType(o, Windows.Forms.ToolStripMenuItem)

                Id = Prefix & "." & aTSI.Name & ".text"
                Txt = aTSI.Text
                If Txt <> "" Then
                    NewTxt = Getmsg(Id, Txt)
                    If NewTxt <> "" Then aTSI.Text = NewTxt
                End If

                Dim oo As Object
                Dim bTSI As Windows.Forms.ToolStripMenuItem
                For Each oo In aTSI.DropDownItems
                    If TypeName(oo) = "ToolStripMenuItem" Then
                        bTSI = CType(oo, Windows.Forms.ToolStripMenuItem)
                        SetLanguageToolStripItem(bTSI, Prefix & "." & aTSI.Name)
                    End If
                Next
            End If
        Next
    End Sub
End Class

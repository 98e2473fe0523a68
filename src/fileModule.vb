' Saves the shared icfPanel to an XML file through icfDataClass and rebuilds icfPanel from such a
' file, then copies it into icfPanelB so compData can tell whether anything changed since the last
' save or load. Panel contents are flattened into parallel arrays: messages of non-step lines go
' in page order under one running cursor, and messages of step lines go line by line under a
' second cursor. Because of this, loadData must read the arrays back in exactly the order saveData
' wrote them. Localized resource texts for input text and clear-back are stored as the fixed
' tokens "INPUTTEXT" and "CLEARBACK" and translated back on load. pushData and popData save and
' restore the working panel and its baseline together.
Imports System.Math
Imports System.Xml.Serialization
Imports System.IO
Module fileModule
    'データ書き込み
    public sub saveData(byval fileName As String)
        Dim conv As New System.Drawing.FontConverter
        Dim fs As System.IO.FileStream
        Dim cursor As Integer
        ' steps holds each line's step count, or 0 when linef marks it as a non-step line. It is
        ' passed with the line and page counts to the icfDataClass constructor.
        Dim steps(icfPanel.danNum -1) As Integer
        
        For i As Integer = 0 To UBound(steps)
            If icfPanel.linef(i) = True Then
                    steps(i) = CInt(icfPanel.line(i).stepNum)
            Else
                    steps(i) = 0
            End If
        Next
        
        Dim icfData As New icfDataClass(icfPanel.danNum ,icfPanel.pageNum ,steps)
        ' loadData checks this tag to choose its v2.0 branch, which also restores the
        ' vertical-font flags.
        icfData.version = "v2.0"
        
        cursor = 0
        For p As Integer = 0 To icfData.pagenum -1
        For i As Integer = 0 To icfData.dannum-1
                If Not icfData.linef(i) Then
                    icfData.pagetext(cursor) = icfPanel.page(p).message(i).text
                    icfData.pagefont(cursor) = conv.ConvertToString(icfPanel.page(p).message(i).font)
                    icfData.pagefontvertical(cursor) = icfPanel.page(p).message(i).fontVertical
                    ' Storing "INPUTTEXT" instead of the resource text keeps the file independent
                    ' of that text, and loadData swaps it back.
                    If icfPanel.page(p).message(i).bmpFile = My.Resources.inputtext Then
                            icfData.pagebmpfile(cursor) = "INPUTTEXT"
                    Else
                            icfData.pagebmpfile(cursor) = icfPanel.page(p).message(i).bmpFile
                    End If
                    cursor += 1
                End If
        Next
        If icfPanel.page(p).pageAction = My.Resources.clearback Then
                icfData.pageaction(p) = "CLEARBACK"
        Else
                icfData.pageaction(p) = icfPanel.page(p).pageAction
        End If
        Next

        'STEP用実行
        Dim cursorAll As Integer = 0
        ' Here cursor counts step lines only and indexes linestep, while cursorAll runs across the
        ' step messages of all step lines. For example, a line with 3 steps followed by one with 2
        ' fills step entries 0–2 and then 3–4.
        cursor = 0
        For i As Integer = 0 To icfData.dannum-1
            If icfData.linef(i) Then
                icfData.linestep(cursor) = icfPanel.line(i).stepNum
                For s As Integer = 0 to icfData.linestep(cursor) -1
                    icfData.steptext(cursorAll) = icfPanel.line(i).stepmessage(s).text
                    icfData.stepfont(cursorAll) = conv.ConvertToString(icfPanel.line(i).stepmessage(s).font)
                    icfData.stepfontvertical(cursorAll) = icfPanel.line(i).stepmessage(s).fontVertical
                    If icfPanel.line(i).stepmessage(s).bmpFile = My.Resources.inputtext Then
                            icfData.stepbmpfile(cursorAll) = "INPUTTEXT"
                    Else
                            icfData.stepbmpfile(cursorAll) = icfPanel.line(i).stepmessage(s).bmpFile
                    End If
                    If icfPanel.line(i).stepmessage(s).stepAction = My.Resources.clearback Then
                            icfData.stepaction(cursorAll) = "CLEARBACK"
                    Else
                            icfData.stepaction(cursorAll) = icfPanel.line(i).stepmessage(s).stepAction
                    End If
                    cursorAll += 1
                Next
                
                cursor +=1
            End If                    
        Next

        Dim serializer As XmlSerializer = New XmlSerializer(GetType(icfDataClass))

        System.IO.File.Delete(fileName)
        fs = New FileStream(fileName, FileMode.Create)

        serializer.Serialize(fs,icfData)

        fs.Close()
        ' Taking the snapshot after writing makes icfPanelB match what was just saved.
        My.Settings.workDir = Path.GetDirectoryName(fileName)
        backupData
        Exit Sub
    End Sub

    'データ読み込み
    Public Function loadData(byval fileName As String) As Boolean
        Dim conv As New System.Drawing.FontConverter
        Dim fs As System.IO.FileStream
        ' cursor starts at 0 as an Integer default and advances across all pages, which mirrors
        ' the page-array order that saveData writes.
        Dim cursor As Integer
        
        Dim serializer As XmlSerializer = New XmlSerializer(GetType(icfDataClass))
        fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
        Dim icfData As icfDataClass
        try
            ' Any deserialization failure shows the wrong-file message and returns False before
            ' icfPanel is touched.
            icfData = CType(serializer.Deserialize(fs), icfDataClass)
        Catch ex As Exception
            MsgBox(My.Resources.wrongfile, MsgBoxStyle.Critical, My.Resources.warning)
            fs.Close
            Return False
        End Try
        fs.Close()
        ' Only the two known version tags are accepted. Any other tag is rejected after the stream
        ' is closed, again leaving the current panel as it was.
        If icfData.version <> "v1.0" And icfData.version <> "v2.0" Then
            MsgBox(My.Resources.wrongfile, MsgBoxStyle.Critical, My.Resources.warning)
            Return False
        End If

        My.Settings.workDir = Path.GetDirectoryName(fileName)

        ' The current panel is replaced only after the file has passed both checks, and
        ' Form1.panelReset runs after the new PanelClass is created but before any fields are
        ' filled.
        icfPanel = new PanelClass
        Form1.panelReset

        ' v1.0 files have no vertical font fields, so that branch leaves fontVertical as the new
        ' PanelClass set it.
        Select Case icfData.version
            Case "v1.0"
                ' linef is copied for every line, but the loops below fill messages only for the
                ' kind of line each flag selects.
                icfPanel.danNum = icfData.dannum
                For i As Integer = 0 To icfData.dannum -1
                    icfPanel.linef(i) = icfData.linef(i)
                Next
                icfPanel.pageNum = icfData.pagenum
                For p As Integer = 0 To icfData.pagenum -1
                For i As Integer = 0 To icfData.dannum-1
                    If Not icfData.linef(i) Then
                        icfPanel.page(p).message(i).text=icfData.pagetext(cursor)
                        icfPanel.page(p).message(i).font=conv.ConvertFromString(icfData.pagefont(cursor))
                        If icfData.pagebmpfile(cursor) = "INPUTTEXT" Then
                            icfPanel.page(p).message(i).bmpFile = My.Resources.inputtext
                        Else
                            icfPanel.page(p).message(i).bmpFile = icfData.pagebmpfile(cursor)
                        End If
                        cursor+=1
                    End If
                Next
                If icfData.pageaction(p)="CLEARBACK" Then
                        icfPanel.page(p).pageAction=My.Resources.clearback
                Else
                        icfPanel.page(p).pageAction=icfData.pageaction(p)
                End If
                Next

                Dim cursorAll As Integer = 0
                ' Resetting cursor lets it index linestep, with one entry per step line, while
                ' cursorAll indexes the step message arrays.
                cursor = 0
                For i As Integer = 0 To icfData.dannum-1
                If icfData.linef(i) Then
                        icfPanel.line(i).stepNum = icfData.linestep(cursor)
                        For s As Integer = 0 to icfData.linestep(cursor) -1
                                icfPanel.line(i).stepmessage(s).text = icfData.steptext(cursorAll)
                                icfPanel.line(i).stepmessage(s).font = conv.ConvertFromString(icfData.stepfont(cursorAll))
                                If icfData.stepbmpfile(cursorAll) = "INPUTTEXT" Then
                                    icfPanel.line(i).stepmessage(s).bmpFile = My.Resources.inputtext
                                Else
                                    icfPanel.line(i).stepmessage(s).bmpFile = icfData.stepbmpfile(cursorAll)
                                End If
                                If icfData.stepaction(cursorAll)="CLEARBACK" Then
                                    icfPanel.line(i).stepmessage(s).stepAction=My.Resources.clearback
                                Else
                                    icfPanel.line(i).stepmessage(s).stepAction=icfData.stepaction(cursorAll)
                                End If
                                cursorAll+=1
                        Next
                        cursor +=1
                End If
                Next
            ' This branch matches the v1.0 branch except that it also restores fontVertical for
            ' page and step messages.
            Case "v2.0"
                icfPanel.danNum = icfData.dannum
                For i As Integer = 0 To icfData.dannum -1
                    icfPanel.linef(i) = icfData.linef(i)
                Next
                icfPanel.pageNum = icfData.pagenum
                For p As Integer = 0 To icfData.pagenum -1
                For i As Integer = 0 To icfData.dannum-1
                    If Not icfData.linef(i) Then
                        icfPanel.page(p).message(i).text=icfData.pagetext(cursor)
                        icfPanel.page(p).message(i).font=conv.ConvertFromString(icfData.pagefont(cursor))
                        icfPanel.page(p).message(i).fontVertical=icfData.pagefontvertical(cursor)
                        If icfData.pagebmpfile(cursor) = "INPUTTEXT" Then
                            icfPanel.page(p).message(i).bmpFile = My.Resources.inputtext
                        Else
                            icfPanel.page(p).message(i).bmpFile = icfData.pagebmpfile(cursor)
                        End If
                        cursor+=1
                    End If
                Next
                If icfData.pageaction(p)="CLEARBACK" Then
                        icfPanel.page(p).pageAction=My.Resources.clearback
                Else
                        icfPanel.page(p).pageAction=icfData.pageaction(p)
                End If
                Next

                Dim cursorAll As Integer = 0
                cursor = 0
                For i As Integer = 0 To icfData.dannum-1
                If icfData.linef(i) Then
                        icfPanel.line(i).stepNum = icfData.linestep(cursor)
                        For s As Integer = 0 to icfData.linestep(cursor) -1
                                icfPanel.line(i).stepmessage(s).text = icfData.steptext(cursorAll)
                                icfPanel.line(i).stepmessage(s).font = conv.ConvertFromString(icfData.stepfont(cursorAll))
                                icfPanel.line(i).stepmessage(s).fontVertical = icfData.stepfontvertical(cursorAll)
                                If icfData.stepbmpfile(cursorAll) = "INPUTTEXT" Then
                                    icfPanel.line(i).stepmessage(s).bmpFile = My.Resources.inputtext
                                Else
                                    icfPanel.line(i).stepmessage(s).bmpFile = icfData.stepbmpfile(cursorAll)
                                End If
                                If icfData.stepaction(cursorAll)="CLEARBACK" Then
                                    icfPanel.line(i).stepmessage(s).stepAction=My.Resources.clearback
                                Else
                                    icfPanel.line(i).stepmessage(s).stepAction=icfData.stepaction(cursorAll)
                                End If
                                cursorAll+=1
                        Next
                        cursor +=1
                End If                    
                Next
        End Select
        ' Taking the baseline after a successful load means later edits are compared against the
        ' loaded state.
        backupData
        Return true
    End Function

    Public Sub backupData()
        ' icfPanelB is the baseline that compData compares against, and it is refreshed after each
        ' save and load.
        icfPanelB = icfPanel.Clone
    End sub

    ''' <summary>
    ''' Returns True when icfPanelB and icfPanel compare equal under PanelClass's &lt;&gt; operator,
    ''' and False otherwise. With no declared return type, callers receive the Boolean as an Object.
    ''' </summary>
    Public Function compData()
        Dim com As Boolean = True
        If icfPanelB <> icfPanel Then com = False 
        Return com
    End Function

    ''' <summary>
    ''' Stores the working panel and its baseline as a pair in icfPanelP and icfPanelBP, so that
    ''' popData puts both back at once.
    ''' </summary>
    Public Sub pushData()
        icfPanelP = icfPanel.Clone
        icfPanelBP = icfPanelB.Clone
    End Sub
    ''' <summary>
    ''' Depends on an earlier pushData, since it clones from icfPanelP and icfPanelBP, which only
    ''' pushData sets in this module.
    ''' </summary>
    Public Sub popData()
        icfPanel = icfPanelP.Clone
        icfPanelB = icfPanelBP.Clone
    End Sub


End Module

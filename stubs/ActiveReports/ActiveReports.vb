' Stand-in for the DataDynamics ActiveReports report engine, which is commercial and served by no
' registry. It holds only what rptBill and the print range window call: it loads the .rpx layout,
' runs the report over the rows that FetchData supplies and prints the pages as text to standard
' output.

Public Enum GroupKeepTogether
    None
    FirstDetail
    All
End Enum

Public Enum NewPage
    None
    Before
End Enum

Public Enum RepeatStyle
    None
    OnPageIncludeNoDetail
End Enum

''' <summary>
''' A control of a section, made from the layout. Only TextBoxes and Labels are printed.
''' </summary>
Public Class ReportControl
    Public Name As String
    Public Text As String = ""
    Public Visible As Boolean = True
End Class

Public Class Label
    Inherits ReportControl
End Class

Public Class Shape
    Inherits ReportControl
End Class

Public Class Line
    Inherits ReportControl
End Class

''' <summary>
''' DataField binds the box to a field. SummaryType SubTotal sums DataField over the rows of the
''' group named by SummaryGroup; PageCount shows the page number.
''' </summary>
Public Class TextBox
    Inherits ReportControl
    Public DataField As String = ""
    Public OutputFormat As String = ""
    Public SummaryType As String = ""
    Public SummaryGroup As String = ""
End Class

Public Class Section
    Public Name As String
    Public Visible As Boolean = True
    Public Controls As New List(Of ReportControl)
    Public Event Format As EventHandler
    Public Event BeforePrint As EventHandler
    Public Event AfterPrint As EventHandler

    ''' <summary>
    ''' Binds the boxes, raises Format and, when the section is visible, puts it on the last page.
    ''' A SubTotal's text is read when the page is printed, after its group has closed.
    ''' </summary>
    Friend Sub subPrint(ByVal rpt As ActiveReport)
        For Each txt As TextBox In Controls.OfType(Of TextBox)()
            If txt.SummaryType = "PageCount" Then
                txt.Text = rpt.Document.Pages.Count
            ElseIf txt.SummaryType = "" AndAlso txt.DataField <> "" Then
                Dim objValue As Object = rpt.Fields(txt.DataField).Value
                txt.Text = If(IsNumeric(objValue), Microsoft.VisualBasic.Format(objValue, txt.OutputFormat), CStr(objValue))
            End If
        Next
        RaiseEvent Format(Me, EventArgs.Empty)
        If Not Visible Then Exit Sub

        RaiseEvent BeforePrint(Me, EventArgs.Empty)
        Dim lstItem As New List(Of KeyValuePair(Of String, Func(Of String)))
        For Each ctl As ReportControl In Controls.Where(Function(c) c.Visible AndAlso (TypeOf c Is TextBox OrElse TypeOf c Is Label))
            Dim txt As TextBox = TryCast(ctl, TextBox)
            Dim strText As String = ctl.Text
            Dim fncText As Func(Of String) = Function() strText
            If txt IsNot Nothing AndAlso txt.SummaryType = "SubTotal" Then
                Dim dicSum As Dictionary(Of String, Decimal) = rpt.mdicSum(txt.SummaryGroup)
                fncText = Function() Microsoft.VisualBasic.Format(dicSum(txt.DataField), txt.OutputFormat)
            End If
            lstItem.Add(New KeyValuePair(Of String, Func(Of String))(ctl.Name, fncText))
        Next
        rpt.Document.Pages.Last.Add(Function() Name & ": " & String.Join("  ", From kv In lstItem Let strText = kv.Value.Invoke Where strText <> "" Select kv.Key & "=" & strText))
        RaiseEvent AfterPrint(Me, EventArgs.Empty)
    End Sub
End Class

Public Class PageHeader
    Inherits Section
End Class

Public Class GroupHeader
    Inherits Section
    Public DataField As String
    Public GroupKeepTogether As GroupKeepTogether
    Public KeepTogether As Boolean
    Public NewPage As NewPage
    Public RepeatStyle As RepeatStyle
End Class

Public Class Detail
    Inherits Section
End Class

Public Class GroupFooter
    Inherits Section
End Class

Public Class PageFooter
    Inherits Section
End Class

Public Class Field
    Public Value As Object
End Class

Public Class FieldCollection
    Inherits Dictionary(Of String, Field)

    Public Overloads Sub Add(ByVal strName As String)
        Add(strName, New Field)
    End Sub
End Class

''' <summary>
''' The printed pages; each holds the lines of its sections in print order, made when printed.
''' </summary>
Public Class Document
    Public Pages As New List(Of List(Of Func(Of String)))

    ''' <summary>
    ''' Writes the pages to standard output: a line for each page, then a line for each section
    ''' with its boxes whose text is not empty.
    ''' </summary>
    Public Sub Print()
        For intP As Integer = 0 To Pages.Count - 1
            Console.WriteLine("==== Page " & (intP + 1) & " ====")
            For Each fncLine As Func(Of String) In Pages(intP)
                Console.WriteLine(fncLine.Invoke)
            Next
        Next
    End Sub
End Class

Public Class ActiveReport
    Public Sections As New Collections.Specialized.OrderedDictionary
    Public Fields As New FieldCollection
    Public Document As New Document
    ''' <summary>
    ''' The sums of each open group (by its header's name), field by field.
    ''' </summary>
    Friend mdicSum As New Dictionary(Of String, Dictionary(Of String, Decimal))

    Public Event DataInitialize As EventHandler
    Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

    Public Class FetchEventArgs
        Inherits EventArgs
        Public EOF As Boolean
    End Class

    ''' <summary>
    ''' Builds the sections and their controls, in file order, from the layout embedded in the
    ''' type's assembly.
    ''' </summary>
    Public Sub LoadLayout(ByVal typReport As Type, ByVal strName As String)
        Dim xmlLayout As XDocument = XDocument.Load(typReport.Assembly.GetManifestResourceStream(strName))
        For Each xmlSection As XElement In xmlLayout.<ActiveReportsLayout>.<Sections>.<Section>
            Dim sec As Section = Activator.CreateInstance(Type.GetType(GetType(Section).Namespace & "." & xmlSection.@Type))
            sec.Name = xmlSection.@Name
            For Each xmlControl As XElement In xmlSection.<Control>
                Dim ctl As ReportControl = Activator.CreateInstance(Type.GetType(GetType(Section).Namespace & "." & xmlControl.@Type))
                For Each xmlAttribute As XAttribute In xmlControl.Attributes.Where(Function(a) a.Name <> "Type")
                    CallByName(ctl, xmlAttribute.Name.LocalName, CallType.Let, xmlAttribute.Value)
                Next
                sec.Controls.Add(ctl)
            Next
            Sections.Add(sec.Name, sec)
        Next
    End Sub

    ''' <summary>
    ''' Fetches the rows until EOF. The outermost group whose DataField value changed (every group
    ''' on the first row) closes its footers and those of the groups inside it, starts a new page
    ''' when its header's NewPage is Before, and opens its header and those inside it; then the
    ''' Detail is printed and the row is added to the sums of the open groups.
    ''' </summary>
    Public Sub Run()
        RaiseEvent DataInitialize(Me, EventArgs.Empty)
        Dim lstHeader As List(Of GroupHeader) = Sections.Values.OfType(Of GroupHeader).ToList
        Dim lstFooter As List(Of GroupFooter) = Sections.Values.OfType(Of GroupFooter).Reverse.ToList
        Dim objKey(lstHeader.Count - 1) As Object
        Dim eArgs As New FetchEventArgs
        Do
            RaiseEvent FetchData(Me, eArgs)
            If eArgs.EOF Then Exit Do

            Dim intG As Integer = 0
            Do While Document.Pages.Count > 0 AndAlso intG < lstHeader.Count AndAlso Object.Equals(objKey(intG), Fields(lstHeader(intG).DataField).Value)
                intG += 1
            Loop
            If intG < lstHeader.Count Then
                subClose(lstFooter, intG)
                If Document.Pages.Count = 0 OrElse lstHeader(intG).NewPage = NewPage.Before Then subNewPage()
                For intJ As Integer = intG To lstHeader.Count - 1
                    objKey(intJ) = Fields(lstHeader(intJ).DataField).Value
                    mdicSum(lstHeader(intJ).Name) = Fields.Keys.ToDictionary(Function(k) k, Function(k) 0D)
                    lstHeader(intJ).subPrint(Me)
                Next
            End If
            For Each dicSum As Dictionary(Of String, Decimal) In mdicSum.Values
                For Each kv As KeyValuePair(Of String, Field) In Fields
                    If IsNumeric(kv.Value.Value) Then dicSum(kv.Key) += CDec(kv.Value.Value)
                Next
            Next
            Sections.Values.OfType(Of Detail).First.subPrint(Me)
        Loop
        subClose(lstFooter, 0)
        If Document.Pages.Count > 0 Then Sections.Values.OfType(Of PageFooter).First.subPrint(Me)
    End Sub

    ''' <summary>
    ''' Prints the footers of the open groups from the innermost out to intG.
    ''' </summary>
    Private Sub subClose(ByVal lstFooter As List(Of GroupFooter), ByVal intG As Integer)
        If Document.Pages.Count = 0 Then Exit Sub
        For intJ As Integer = lstFooter.Count - 1 To intG Step -1
            lstFooter(intJ).subPrint(Me)
        Next
    End Sub

    Private Sub subNewPage()
        If Document.Pages.Count > 0 Then Sections.Values.OfType(Of PageFooter).First.subPrint(Me)
        Document.Pages.Add(New List(Of Func(Of String)))
        Sections.Values.OfType(Of PageHeader).First.subPrint(Me)
    End Sub
End Class

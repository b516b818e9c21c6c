Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media

Partial Public Class Report
    Inherits UserControl

    Dim PageCount, CurrentPage As Integer
    Dim CurrentZoom As Integer


    Dim DocScaleTrans As ScaleTransform


    Public Sub New()

        CurrentZoom = 100    'set to initial setting....lower is zoomed out
        DocScaleTrans = New ScaleTransform  'sets to fire scaletransforms for the document page

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub Report_Initialized(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Initialized
        'StackPanel Correction used to set the correct centerX+Y factor to center the pages when zoomed in or out


        ReportPgVwrGrid.RenderTransform = DocScaleTrans
        DocScaleTrans.CenterX = ReportCanvas.Width / 2
        DocScaleTrans.CenterY = ReportCanvas.Height / 2
    End Sub

    'Notifies what the page width is after the control has resized or a positional change has occured
    ReadOnly Property PageWidth() As Double
        Get
            Return ReportCanvas.ActualWidth
        End Get
    End Property
    'Notifies what the page height is after the control has resized or a positional change has occured
    ReadOnly Property PageHeight() As Double
        Get
            Return ReportCanvas.ActualHeight
        End Get
    End Property


    'Tells the control what document to use to set as the Report File Document
    Property Document() As System.Windows.Documents.FlowDocument
        Get
            Return GetValue(DocumentProperty)
        End Get
        Set(ByVal value As System.Windows.Documents.FlowDocument)
            SetValue(DocumentProperty, value)
        End Set
    End Property

    'Sets the report document to view in the ReportFlowPgViewer
    Public Shared DocumentProperty As DependencyProperty = DependencyProperty.Register("Document", GetType(System.Windows.Documents.FlowDocument), GetType(Report), _
    New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf FlowDocChange)))

    Private Shared Sub FlowDocChange(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim ReportPgVwr As Report = CType(source, Report)

        ReportPgVwr.ReportFlowPgViewer.Document = CType(e.NewValue, System.Windows.Documents.FlowDocument)

        ReportPgVwr.CurrentPage = 1

        ReportPgVwr.DocScaleTrans.ScaleX = 1    'Used to set value back to 1 after new file is loaded
        ReportPgVwr.DocScaleTrans.ScaleY = 1
        ReportPgVwr.CurrentZoom = 100
        ReportPgVwr.ZoomTextBlock.Text = "100%"

    End Sub

    'Use this propterty to set the report if it is written
    Public Property DocXElement() As System.Xml.Linq.XElement
        Get
            Return GetValue(DocXElementProperty)
        End Get
        Set(ByVal value As System.Xml.Linq.XElement)
            SetValue(DocXElementProperty, value)
        End Set
    End Property

    Public Shared ReadOnly DocXElementProperty As DependencyProperty = _
     DependencyProperty.Register("DocXElement", GetType(System.Xml.Linq.XElement), GetType(Report), _
     New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf DocXElementChange)))

    Private Shared Sub DocXElementChange(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim ReportPgVwr As Report = CType(source, Report)

        Dim XmlStrm As String = CType(e.NewValue, System.Xml.Linq.XElement).ToString

        Try
            Dim RptDoc As FlowDocument = Windows.Markup.XamlReader.Load(New Xml.XmlTextReader(New IO.StringReader(XmlStrm)))

            ReportPgVwr.ReportFlowPgViewer.Document = RptDoc

            ReportPgVwr.CurrentPage = 1

            ReportPgVwr.DocScaleTrans.ScaleX = 1    'Used to set scale value back to 1 after new file is loaded
            ReportPgVwr.DocScaleTrans.ScaleY = 1
            ReportPgVwr.CurrentZoom = 100
            ReportPgVwr.ZoomTextBlock.Text = "100%"

        Catch exc As System.Windows.Markup.XamlParseException
            MessageBox.Show(exc.Message)

        End Try


    End Sub
    'Use this property and propertytable event handler if over ride behavior for RecordTable is preffered
    Public Property Table() As System.Data.DataTable
        Get
            Return GetValue(TableProperty)
        End Get
        Set(ByVal value As System.Data.DataTable)
            SetValue(TableProperty, value)
        End Set
    End Property

    Public Shared ReadOnly TableProperty As DependencyProperty = DependencyProperty.Register("Table", GetType(System.Data.DataTable), GetType(Report), _
    New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf TableChanged)))

    Private Shared Sub TableChanged(ByVal sender As Object, ByVal e As DependencyPropertyChangedEventArgs)
        Dim RptViewer As Report = CType(sender, Report)
        Dim Dt As System.Data.DataTable = CType(e.NewValue, System.Data.DataTable)


        RptViewer.GetReportDocument(Dt)

    End Sub

    'following sub handles how to generate a new flowdocument for the default report writer and view it on the control

    Private Sub GetReportDocument(ByVal ReportTable As System.Data.DataTable)

        Dim ReportXElements As XElement = <FlowDocument xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation"
                                              xmlns:x="http://schemas.microsoft.com/winfx/2006/xaml"
                                              Background="WhiteSmoke" FontSize="12" PagePadding="5,5">
                                              <!--Logo-->
                                              <BlockUIContainer>
                                                  <Image Height="60" Width="200" Margin="5"/>
                                              </BlockUIContainer>
                                              <Paragraph Margin="10" FontWeight="Bold">Report</Paragraph>
                                              <Table Margin="10" BorderThickness="1" BorderBrush="LightGray">
                                                  <Table.Columns>
                                                      <TableColumn Width="*"/>
                                                      <TableColumn Width="2*"/>
                                                      <TableColumn Width="2*"/>
                                                  </Table.Columns>
                                                  <TableRowGroup>
                                                      <TableRow Background="SkyBlue" Foreground="White" FontWeight="Bold">
                                                          <TableCell><Paragraph Margin="5">Id</Paragraph></TableCell>
                                                          <TableCell><Paragraph Margin="5">Name</Paragraph></TableCell>
                                                          <TableCell><Paragraph Margin="5">Value</Paragraph></TableCell>
                                                      </TableRow>
                                                      <!--Enter Rows, Columns, and Data for the Report-->
                                                      <%= From Rw In ReportTable.Rows _
                                                          Select <TableRow>
                                                                     <TableCell BorderThickness="1" BorderBrush="LightGray">
                                                                         <Paragraph Margin="5"><%= Rw(0) %></Paragraph>
                                                                     </TableCell>
                                                                     <TableCell BorderThickness="1" BorderBrush="LightGray">
                                                                         <Paragraph Foreground="MidnightBlue" Margin="5"><%= Rw(1) %></Paragraph>
                                                                     </TableCell>
                                                                     <TableCell BorderThickness="1" BorderBrush="LightGray">
                                                                         <Paragraph Foreground="Gray" Margin="5"><%= Rw(2) %></Paragraph>
                                                                     </TableCell>
                                                                 </TableRow> %>
                                                  </TableRowGroup>
                                              </Table>
                                          </FlowDocument>

        Dim RptDoc As String = ReportXElements.ToString

        Dim Doc As FlowDocument = Windows.Markup.XamlReader.Load(New Xml.XmlTextReader(New IO.StringReader(RptDoc)))

        Me.ReportFlowPgViewer.Document = Doc

        Me.CurrentPage = 1

    End Sub


    'Sub to set the Page TextBox and to show that page is currently selected
    Private Sub PageSelectionText()

        PagesTextBlock.Text = CurrentPage.ToString & " / " & PageCount.ToString

    End Sub

    'Sub for page change request from the FirstPage button

    Private Sub FirstPageButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles FirstPageButton.Click

        If PageCount > 1 AndAlso CurrentPage <> 1 Then
            ReportFlowPgViewer.FirstPage()
            CurrentPage = 1

            PageSelectionText()

        Else

        End If

    End Sub

    'Sub for page change request from the LastPage button

    Private Sub LastPageButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles LastPageButton.Click

        If PageCount > 1 AndAlso CurrentPage <> PageCount Then
            ReportFlowPgViewer.LastPage()
            CurrentPage = PageCount

            PageSelectionText()

        Else

        End If


    End Sub
    'Sub for page change requeset from the next page repeat button

    Private Sub NextPageRptButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles NextPageRptButton.Click

        If PageCount > 1 AndAlso CurrentPage <> PageCount Then
            ReportFlowPgViewer.NextPage()
            CurrentPage = CurrentPage + 1

            PageSelectionText()

        Else

        End If

    End Sub
    'Sub for page change request from the Previous Page repeat button

    Private Sub PrevPageRptButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles PrevPageRptButton.Click

        If PageCount > 1 AndAlso CurrentPage <> 1 Then
            ReportFlowPgViewer.PreviousPage()
            CurrentPage = CurrentPage - 1

            PageSelectionText()

        Else

        End If
    End Sub

    Private Sub PrintButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles PrintButton.Click

        If PageCount > 0 Then
            ReportFlowPgViewer.Print()
        End If

    End Sub

    'Sub for zooming in the report view 

    Private Sub ZoomInButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ZoomInButton.Click


        If DocScaleTrans.ScaleX < 1.25 Then
            DocScaleTrans.ScaleX += 0.25
            DocScaleTrans.ScaleY += 0.25

            CurrentZoom += 25

            ZoomTextBlock.Text = CurrentZoom.ToString & "%"
        End If


    End Sub
    'Sub for zooming out the report view

    Private Sub ZoomOutButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ZoomOutButton.Click
        If DocScaleTrans.ScaleX > 0.75 Then
            DocScaleTrans.ScaleX -= 0.25
            DocScaleTrans.ScaleY -= 0.25

            CurrentZoom -= 25

            ZoomTextBlock.Text = CurrentZoom.ToString & "%"

            ReportScrollViewer.ScrollToVerticalOffset(-5)
        End If
    End Sub
    'Sub to determine the Number of Pages in the Report

    Private Sub ReportFlowPgViewer_LayoutUpdated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportFlowPgViewer.LayoutUpdated

        If ReportFlowPgViewer.PageCount > 0 Then
            PageCount = ReportFlowPgViewer.PageCount
            PageSelectionText()
        Else

        End If

    End Sub
    'Sub to override the mousewheel behavior of the flowPgViewer, allowing for direct control of the ScrollViewers Scrollingbar


    Private Sub ReportFlowPgViewer_PreviewMouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseWheelEventArgs) Handles ReportFlowPgViewer.PreviewMouseWheel
        e.Handled = True
    End Sub
End Class

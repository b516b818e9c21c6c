' Fills a report control with WPF flow documents built as Visual Basic XML literals. When the
' window loads, a ten-row DataTable becomes a table document: a LINQ query over its rows yields
' one TableRow per record, the literal is turned into a string, and XamlReader parses that string
' into a FlowDocument. The button handler takes the same string-and-parse path for a document of
' sample paragraphs and two bulleted lists, and shows it in place of the table report. Both
' literals declare the presentation namespace on their root element so that XamlReader can map
' each element to a WPF type.
Imports System.IO
Imports System.Data
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Markup
Imports System.Xml
Imports System.Xml.Linq

Partial Public Class Window1

    ''' <summary>
    ''' The header row is written directly into the literal, and the query then adds one bordered
    ''' row per DataTable record after it. The ten records therefore give eleven table rows.
    ''' </summary>
    Private Sub Window1_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded

        ' Create DataTable & Add Rows
        Dim dt As New DataTable

        ' Columns are added in the order ID, Product, Type, and Rows.Add fills values by position.
        ' The literal reads them back by index 0, 1 and 2, so reordering the columns here would
        ' shift which cell shows which value.
        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("Product", GetType(String))
        dt.Columns.Add("Type", GetType(String))
        dt.Rows.Add(1, "Volvo", "House")
        dt.Rows.Add(2, "Peugeot", "Peugeot")
        dt.Rows.Add(3, "Toyota", "Network Adapter")
        dt.Rows.Add(4, "Lexus", "Monitor")
        dt.Rows.Add(5, "Lamborghini", "Jet plane")
        dt.Rows.Add(6, "Bugatti", "This is some text.")
        dt.Rows.Add(7, "Ford", "Internet Download Manager")
        dt.Rows.Add(8, "Honda", "Scooter")
        dt.Rows.Add(9, "Audi", "Sedan")
        dt.Rows.Add(10, "Mercedes", "Truck")

        ' LINQ To XML
        Dim DataTableToXP = _
            <FlowDocument xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation" xmlns:x="http://schemas.microsoft.com/winfx/2006/xaml" FontFamily="Segoe UI" FontSize="12" IsOptimalParagraphEnabled="True" IsHyphenationEnabled="True">
                <!-- Report Header -->
                <BlockUIContainer>
                    <Rectangle Fill="SteelBlue" Width="600" Height="4"/>
                </BlockUIContainer>
                <Paragraph TextAlignment="Justify" FontWeight="SemiBold">Product Report</Paragraph>
                <Table TextAlignment="Justify" BorderBrush="Black" BorderThickness="1">
                    <Table.Columns>
                        <TableColumn Width="50"/>
                        <TableColumn Width="200"/>
                        <TableColumn Width="200"/>
                    </Table.Columns>
                    <TableRowGroup>
                        <TableRow Background="LightGray" Foreground="Navy" FontWeight="SemiBold">
                            <TableCell>
                                <Paragraph TextAlignment="Center">ID</Paragraph>
                            </TableCell>
                            <TableCell>
                                <Paragraph TextAlignment="Center">Product</Paragraph>
                            </TableCell>
                            <TableCell>
                                <Paragraph TextAlignment="Center">Type</Paragraph>
                            </TableCell>
                        </TableRow>
                        <!-- Loop through the rows of a DataTable With Header Rows -->
                        <%= From row In dt.Rows _
                            Select <TableRow>
                                       <TableCell BorderBrush="Black" BorderThickness="1">
                                           <Paragraph TextAlignment="Center"><%= row(0) %></Paragraph>
                                       </TableCell>
                                       <TableCell BorderBrush="Black" BorderThickness="1">
                                           <Paragraph Foreground="DarkBlue" TextAlignment="Center"><%= row(1) %></Paragraph>
                                       </TableCell>
                                       <TableCell BorderBrush="Black" BorderThickness="1">
                                           <Paragraph Foreground="DarkGreen" TextAlignment="Center"><%= row(2) %></Paragraph>
                                       </TableCell>
                                   </TableRow> %>
                    </TableRowGroup>
                </Table>
            </FlowDocument>

        ' Method To Convert LINQ To XAML Into String
        Dim strDTXML As String = DataTableToXP.ToString()
        ' Only XamlParseException is caught. On that error the message is shown in a box and the
        ' control keeps the document it already had.
        Try
            ' Convert String To XAML FlowDocument & Assign It To Report Control
            Dim dtflowDoc As FlowDocument = DirectCast(XamlReader.Load(New XmlTextReader(New System.IO.StringReader(strDTXML))), FlowDocument)
            ' Assigning a new FlowDocument replaces the control's content completely.
            ReportDocCtrl.Document = dtflowDoc
        Catch pex As System.Windows.Markup.XamlParseException
            MessageBox.Show(pex.Message)
        End Try

    End Sub

    Private Sub DocButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles DocButton.Click

        ' Create Document
        Dim arrNameOfCars() As String = New String(3) {"Saab", "Skoda", "Tata", "Ferrari"}
        ' The same Double sets the document's FontSize attribute and is also embedded as plain
        ' text. The XML literal writes 14.0 as "14".
        Dim CellFontSize As Double = 14.0
        ' This value only appears as text and is never applied as a FontStyle. Adjacent embedded
        ' values merge with no separator, so the first, third and fifth paragraphs begin with
        ' "14Italic", followed by the bold "Custom Values".
        Dim CellFontStyle As String = "Italic" '//Regular, Bold, Italic

        ' The document is built like the table report but from the array: each of the four names
        ' becomes one ListItem in the disc-marked list.
        Dim DataTableToXP = _
            <FlowDocument xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation" xmlns:x="http://schemas.microsoft.com/winfx/2006/xaml" FontFamily="Segoe UI" FontSize=<%= CellFontSize %> IsOptimalParagraphEnabled="True" IsHyphenationEnabled="True">
                <Paragraph TextAlignment="Justify" Margin="5"><%= CellFontSize %><%= CellFontStyle %><Bold>Custom Values</Bold>Are Shown At The Start Of This Paragraph.</Paragraph>
                <Paragraph TextAlignment="Justify" Margin="5">This paragraph uses the default font of the document.<Bold>Bold Text</Bold>Follows the regular text.</Paragraph>
                <Paragraph TextAlignment="Justify" Margin="5" TextIndent="20"><%= CellFontSize %><%= CellFontStyle %><Bold>Custom Values</Bold>Are Shown At The Start Of This Paragraph.</Paragraph>
                <Paragraph TextAlignment="Justify" Margin="5">This paragraph uses the default font of the document.<Bold>Bold Text</Bold>Follows the regular text.</Paragraph>
                <Paragraph TextAlignment="Justify" Margin="5"><%= CellFontSize %><%= CellFontStyle %><Bold>Custom Values</Bold>Are Shown At The Start Of This Paragraph.</Paragraph>
                <Paragraph TextAlignment="Justify" Margin="5">This paragraph uses the default font of the document.<Bold>Bold Text</Bold>Follows the regular text.</Paragraph>
                <List MarkerStyle="Disc">
                    <%= From row In arrNameOfCars _
                        Select <ListItem>
                                   <Paragraph><%= row %></Paragraph>
                               </ListItem> %>
                </List>
                <BlockUIContainer>
                    <Rectangle Fill="Gray" MinHeight="2" Width="500"/>
                </BlockUIContainer>
            </FlowDocument>

        ' A standalone literal is not inside the FlowDocument literal, so it declares the
        ' presentation namespace itself.
        Dim CarList = _
            <List xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation" MarkerStyle="Disc">
                <%= From row In arrNameOfCars _
                    Select <ListItem>
                               <Paragraph><%= row %></Paragraph>
                           </ListItem> %>
            </List>
        ' Add appends CarList as the last child of the root, after the gray rule. The four car
        ' names therefore appear a second time, below the rule.
        DataTableToXP.Add(CarList)

        ' Convert LINQ To XML Into XAML FlowDocument & Assign It To Report Control
        Dim dtflowDoc As FlowDocument = DirectCast(XamlReader.Load(New XmlTextReader(New System.IO.StringReader(DataTableToXP.ToString()))), FlowDocument)
        ' The document shown since the window loaded is replaced with this one.
        ReportDocCtrl.Document = dtflowDoc


    End Sub

End Class

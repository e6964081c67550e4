' Stand-in for Microsoft's ReportViewer control (namespace Microsoft.Reporting.WinForms, assembly
' Microsoft.ReportViewer.WinForms), which no package registry here serves. It carries only the
' members Teldalor's report viewer forms use and reads no report definition (.rdlc): RefreshReport
' lays out on the control, as plain text, the parameters it was given and the rows of each data
' source, and shows as a picture every image held as bytes in a data source.
Imports System.ComponentModel
Imports System.IO

Namespace Microsoft.Reporting.WinForms

    ''' <summary>
    ''' A report parameter: a name and its value as text.
    ''' </summary>
    Public Class ReportParameter
        Friend ReadOnly Name As String
        Friend ReadOnly Value As String

        Public Sub New(ByVal name As String, ByVal value As String)
            Me.Name = name
            Me.Value = value
        End Sub
    End Class

    ''' <summary>
    ''' A named data source. Value is anything a BindingSource can bind to: a BindingSource, a
    ''' DataTable, a DataView or a list.
    ''' </summary>
    Public Class ReportDataSource
        Public Property Name As String
        Public Property Value As Object
    End Class

    Public Class LocalReport
        Private ReadOnly _dataSources As New System.Collections.ObjectModel.Collection(Of ReportDataSource)
        ' Parameters in the order they were first set.
        Friend ReadOnly Parameters As New List(Of ReportParameter)

        ''' <summary>
        ''' Kept only: the stand-in draws no report definition.
        ''' </summary>
        Public Property ReportEmbeddedResource As String

        Public ReadOnly Property DataSources As System.Collections.ObjectModel.Collection(Of ReportDataSource)
            Get
                Return _dataSources
            End Get
        End Property

        ''' <summary>
        ''' A parameter set again under the same name takes the new value in its old place.
        ''' </summary>
        Public Sub SetParameters(ByVal parameters As IEnumerable(Of ReportParameter))
            For Each p As ReportParameter In parameters
                Dim i As Integer = Me.Parameters.FindIndex(Function(q) q.Name = p.Name)
                If i >= 0 Then
                    Me.Parameters(i) = p
                Else
                    Me.Parameters.Add(p)
                End If
            Next
        End Sub
    End Class

    Public Class ReportViewer
        Inherits UserControl

        Private ReadOnly _localReport As New LocalReport

        Public Sub New()
            Me.AutoScroll = True
            Me.BackColor = Color.White
        End Sub

        Public ReadOnly Property LocalReport As LocalReport
            Get
                Return _localReport
            End Get
        End Property

        ''' <summary>
        ''' Lays the report out again from the current parameters and data sources: one block of
        ''' "name: value" lines, then for each data source its name, a header of its text columns,
        ''' one line per row, and a picture for each non-empty byte-array value.
        ''' </summary>
        Public Sub RefreshReport()
            Me.SuspendLayout()
            For Each c As Control In Me.Controls.Cast(Of Control)().ToList()
                c.Dispose()
            Next
            Me.Controls.Clear()
            Me.AutoScrollPosition = Point.Empty

            Dim y As Integer = 0
            Dim lines As New List(Of String)
            For Each p As ReportParameter In _localReport.Parameters
                lines.Add(p.Name & ": " & p.Value)
            Next
            y = AddText(lines, y)

            For Each source As ReportDataSource In _localReport.DataSources
                Dim props As List(Of PropertyDescriptor) = ListBindingHelper.GetListItemProperties(source.Value).Cast(Of PropertyDescriptor)().ToList()
                Dim textProps As List(Of PropertyDescriptor) = props.Where(Function(pd) pd.PropertyType IsNot GetType(Byte())).ToList()
                Dim imageProps As List(Of PropertyDescriptor) = props.Where(Function(pd) pd.PropertyType Is GetType(Byte())).ToList()
                Dim images As New List(Of Image)
                lines = New List(Of String) From {"[" & source.Name & "]"}
                If textProps.Count > 0 Then
                    lines.Add(String.Join(" | ", textProps.Select(Function(pd) pd.Name)))
                End If
                Dim rows As IEnumerable = TryCast(ListBindingHelper.GetList(source.Value), IEnumerable)
                If rows IsNot Nothing Then
                    For Each item As Object In rows
                        If textProps.Count > 0 Then
                            lines.Add(String.Join(" | ", textProps.Select(Function(pd) Convert.ToString(pd.GetValue(item)))))
                        End If
                        For Each pd As PropertyDescriptor In imageProps
                            Dim bytes As Byte() = TryCast(pd.GetValue(item), Byte())
                            If bytes IsNot Nothing AndAlso bytes.Length > 0 Then
                                ' GDI+ reads the stream while the image lives, so it stays open.
                                images.Add(Image.FromStream(New MemoryStream(bytes)))
                            End If
                        Next
                    Next
                End If
                y = AddText(lines, y)
                For Each img As Image In images
                    Dim picture As New PictureBox
                    picture.SizeMode = PictureBoxSizeMode.AutoSize
                    picture.Image = img
                    picture.Location = New Point(0, y)
                    Me.Controls.Add(picture)
                    y += picture.Height
                Next
            Next
            Me.ResumeLayout()
        End Sub

        ''' <summary>
        ''' Adds the lines as one label at y and returns the y below it.
        ''' </summary>
        Private Function AddText(ByVal lines As List(Of String), ByVal y As Integer) As Integer
            Dim label As New Label
            label.AutoSize = True
            label.UseMnemonic = False
            label.Text = String.Join(Environment.NewLine, lines)
            label.Location = New Point(0, y)
            label.Padding = New Padding(4)
            Me.Controls.Add(label)
            Return y + label.GetPreferredSize(Size.Empty).Height
        End Function
    End Class

End Namespace

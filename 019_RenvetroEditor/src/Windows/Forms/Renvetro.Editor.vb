' Windows Forms helpers for the editor. An abstract base class leaves the default context menus to
' subclasses. Two combo boxes remember the item last selected and put it back when their bound
' IBindingList raises ListChanged, since a list change can move the selection. ImageHelper
' converts images to a given format, either to a file next to the source or to a memory stream,
' and copies a whole stream to a file.
Imports Renvetro.Views
Imports System.IO
Imports System.Drawing.Imaging

#Region "Windows.Forms"
Namespace Windows.Forms
Public MustInherit Class ContextMenuFactoryBase : Implements IContextMenuFactory
    Public MustOverride Function GetDefaultContextMenus() As System.Collections.Generic.List(Of System.Windows.Forms.ContextMenuStrip) Implements IContextMenuFactory.GetDefaultContextMenus

End Class
End Namespace 'Renvetro.Editor.Windows.Forms
Namespace Windows.Forms
Public Class BindableToolstripComboBox : Inherits System.Windows.Forms.ToolStripComboBox
    Private currentItem As Object
    'managed events
    Private WithEvents _internalComboBox As ComboBox

    Public Sub New()
        MyBase.New()
        ' ToolStripComboBox hosts a real ComboBox. Keeping it in a WithEvents field lets the
        ' Handles clauses below receive its DataSourceChanged and SelectedIndexChanged events.
        Me._internalComboBox = Me.ComboBox
    End Sub
    Public Sub NotifyListChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        If Not currentItem Is Nothing Then
            ' The comparison is by reference. The stored item is reselected only when the list
            ' change has left a different object selected.
            If Not currentItem Is _internalComboBox.SelectedItem Then
                Me.SelectedItem = currentItem
            End If
        End If
    End Sub
    Private Sub _internalComboBox_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _internalComboBox.DataSourceChanged
        If TypeOf Me._internalComboBox.DataSource Is System.ComponentModel.IBindingList Then
            ' Only data sources that implement IBindingList raise ListChanged, so any other source
            ' gets no selection restore.
            AddHandler CType(Me._internalComboBox.DataSource, System.ComponentModel.IBindingList).ListChanged, AddressOf NotifyListChanged
        End If
    End Sub

    Private Sub _internalComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _internalComboBox.SelectedIndexChanged
        currentItem = Me.SelectedItem
    End Sub
    ''' <summary>
    ''' Selects the list item whose "ID" property, read as a string, equals key. The property is
    ''' looked up on the type of the first item. If several items match, the last one stays
    ''' selected. Any error, such as a source that is not an IBindingList or has no "ID" property,
    ''' is swallowed and the selection is left as it was.
    ''' </summary>
    Public Sub SetCurrentItem(ByVal key As String)
        Try
            Dim list As System.ComponentModel.IBindingList
            list = Me._internalComboBox.DataSource
            If Not list Is Nothing AndAlso list.Count > 0 Then
                Dim prop As System.Reflection.PropertyInfo
                prop = list.Item(0).GetType.GetProperty("ID")
                Dim idValue As String
                Dim o As Object
                For Each o In list
                    idValue = prop.GetValue(o, Nothing)
                    If idValue = key Then
                        Me.SelectedItem = o
                        currentItem = SelectedItem
                    End If
                Next


            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
End Namespace 'Renvetro.Editor.Windows.Forms
Namespace Windows.Forms
Public Class BindableComboBox : Inherits ComboBox
    Private currentItem As Object
    Private boundList As System.ComponentModel.IBindingList
    Protected Overrides Sub OnDataSourceChanged(ByVal e As System.EventArgs)
        MyBase.OnDataSourceChanged(e)
        ' The handler is removed from the old list before the new one is hooked up. Otherwise
        ' changes to a list that is no longer shown would still reset the selection.
        If Not boundList Is Nothing Then
            RemoveHandler boundList.ListChanged, AddressOf NotifyListChanged
        End If
        boundList = TryCast(Me.DataSource, System.ComponentModel.IBindingList)
        If Not boundList Is Nothing Then
            AddHandler boundList.ListChanged, AddressOf NotifyListChanged
        End If
    End Sub
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        ' Both selection events record the item, so currentItem follows changes made through
        ' either the index or the item.
        currentItem = Me.SelectedItem
    End Sub
    Protected Overrides Sub OnSelectedItemChanged(ByVal e As System.EventArgs)
        MyBase.OnSelectedItemChanged(e)
        currentItem = Me.SelectedItem
    End Sub
    Public Sub NotifyListChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        If Not currentItem Is Nothing Then
            If Not currentItem Is Me.SelectedItem Then
                Me.SelectedItem = currentItem
            End If
        End If
    End Sub

End Class
End Namespace 'Renvetro.Editor.Windows.Forms
#End Region

Public Class ImageHelper
    ''' <summary>
    ''' Saves a copy next to the source, with the same base name and an extension taken from
    ''' format.ToString. For example, "C:\img\photo.bmp" with ImageFormat.Png becomes
    ''' "C:\img\photo.Png". Any failure returns False and creates no file.
    ''' </summary>
    Public Shared Function ConvertBitmap(ByVal fileName As String, ByVal format As System.Drawing.Imaging.ImageFormat) As Boolean
        Try
            Using myBitmap As New Bitmap(fileName)
                Dim myFormat As ImageFormat = format
                Dim filePath As String
                filePath = System.IO.Path.GetDirectoryName(fileName)
                ' GetDirectoryName gives Nothing for a root path, so If turns that into "" and
                ' Combine still works.
                filePath = System.IO.Path.Combine(If(filePath, ""), System.IO.Path.GetFileNameWithoutExtension(fileName))
                filePath = filePath & "." & format.ToString
                myBitmap.Save(filePath, myFormat)
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns a new MemoryStream holding the converted image, with its position left after the
    ''' written data. If reading or saving fails, the stream is returned empty.
    ''' </summary>
    Public Shared Function ConvertBitmap(ByVal bmpInputStream As IO.Stream, ByVal format As System.Drawing.Imaging.ImageFormat) As IO.Stream
        Dim ms As IO.Stream = New IO.MemoryStream()
        Try
            Using myBitmap As New Bitmap(bmpInputStream)
                Select Case format.ToString.ToLower
                    ' Requests for WMF or EMF are written as BMP data instead.
                    Case "wmf", "emf"
                        myBitmap.Save(ms, ImageFormat.Bmp)
                    Case Else
                        myBitmap.Save(ms, format)
                End Select
            End Using
        Catch
        End Try
        Return ms
    End Function

    ''' <summary>
    ''' Overwrites path with every byte of st, starting at position 0, so st must be seekable. It
    ''' returns True whenever it finishes, and exceptions reach the caller.
    ''' </summary>
    Public Shared Function SaveStreamToFile(ByVal st As IO.Stream, ByVal path As String) As Boolean
        Dim fs As New FileStream(path, FileMode.Create, FileAccess.Write)
        Dim rd As New BinaryReader(st)
        Dim wr As New BinaryWriter(fs)
        st.Position = 0
        Dim b As Byte
        Dim i As Int64
        For i = 0 To st.Length - 1
            b = rd.ReadByte
            wr.Write(b)
        Next
        wr.Flush()
        fs.Close()
        Return True
    End Function
End Class

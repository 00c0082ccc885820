' The columns' inner controls hand these helpers on to CommandService's own and convert the
' result to their own structures.

Partial Class ComboBoxColumn
    Partial Class cbBox
        ''' <summary>
        ''' Each helper makes a new CommandService, calls one of its methods with the given text and
        ''' hands the result to CommandService.CopyItem for this class's structure; nothing is kept
        ''' between calls.
        ''' </summary>
        Private Function DecodeKey(ByVal e As String) As _Data1
            Return CommandService.CopyItem(Of _Data1)(New CommandService().SessionModeItem(e))
        End Function
        ''' <summary>
        ''' In every class here the DayFactorItem helper returns a different structure from the
        ''' others, as DataGridCommands does with its Integer-text CommandBox.
        ''' </summary>
        Private Function DecodeNumber(ByVal e As String) As _Data
            Return CommandService.CopyItem(Of _Data)(New CommandService().DayFactorItem(e))
        End Function
        Private Function DecodeAddress(ByVal e As String) As _Data1
            Return CommandService.CopyItem(Of _Data1)(New CommandService().CheckUrl(e))
        End Function
        Private Function Decode(ByVal e As String) As _Data1
            Return CommandService.CopyItem(Of _Data1)(New CommandService().BuildCode(e))
        End Function
        ''' <summary>
        ''' This overload differs from Decode(String) only by its parameters, and it builds the
        ''' result with the structure's constructor from OpenDialog's result instead of through
        ''' CopyItem.
        ''' </summary>
        Private Function Decode(ByVal PageName As String, ByVal PageWidth As Integer, ByVal PageHeight As Integer, ByVal PageScroll As Boolean) As _Data1
            Return New _Data1(New CommandService().OpenDialog(PageName, PageWidth, PageHeight, PageScroll))
        End Function
    End Class
End Class

Partial Class DatePickerColumn
    Partial Class DatePickerColumnControl
        ''' <summary>
        ''' Same five helpers as cbBox, mapped onto o and n, with the same pairing of CommandService
        ''' methods.
        ''' </summary>
        Private Function gt(ByVal e As String) As o
            Return CommandService.CopyItem(Of o)(New CommandService().SessionModeItem(e))
        End Function
        Private Function uv(ByVal e As String) As n
            Return CommandService.CopyItem(Of n)(New CommandService().DayFactorItem(e))
        End Function
        Private Function gw(ByVal e As String) As o
            Return CommandService.CopyItem(Of o)(New CommandService().CheckUrl(e))
        End Function
        Private Function go(ByVal e As String) As o
            Return CommandService.CopyItem(Of o)(New CommandService().BuildCode(e))
        End Function
        ''' <summary>
        ''' Overload of go whose page name, size and scroll flag are passed unchanged to OpenDialog.
        ''' </summary>
        Private Function go(ByVal PageName As String, ByVal PageWidth As Integer, ByVal PageHeight As Integer, ByVal PageScroll As Boolean) As o
            Return New o(New CommandService().OpenDialog(PageName, PageWidth, PageHeight, PageScroll))
        End Function
    End Class
End Class

Partial Class NumericColumn
    Partial Class NumericColumnControl
        ''' <summary>
        ''' This control has only the SessionModeItem, DayFactorItem and CheckUrl helpers, with no
        ''' BuildCode or OpenDialog pair.
        ''' </summary>
        Private Function oa(ByVal e As String) As TextState
            Return CommandService.CopyItem(Of TextState)(New CommandService().SessionModeItem(e))
        End Function
        Private Function uy(ByVal e As String) As NumberState
            Return CommandService.CopyItem(Of NumberState)(New CommandService().DayFactorItem(e))
        End Function
        Private Function od(ByVal e As String) As TextState
            Return CommandService.CopyItem(Of TextState)(New CommandService().CheckUrl(e))
        End Function
    End Class
End Class

Partial Class TextEditColumn
    Partial Class KarakurtTextEditButtonControl
        ''' <summary>
        ''' Same five helpers as cbBox, producing OSDescription except for va, whose DayFactorItem
        ''' result becomes OSArchitecture.
        ''' </summary>
        Private Function sc(ByVal e As String) As OSDescription
            Return CommandService.CopyItem(Of OSDescription)(New CommandService().SessionModeItem(e))
        End Function
        Private Function va(ByVal e As String) As OSArchitecture
            Return CommandService.CopyItem(Of OSArchitecture)(New CommandService().DayFactorItem(e))
        End Function
        Private Function sf(ByVal e As String) As OSDescription
            Return CommandService.CopyItem(Of OSDescription)(New CommandService().CheckUrl(e))
        End Function
        Private Function rx(ByVal e As String) As OSDescription
            Return CommandService.CopyItem(Of OSDescription)(New CommandService().BuildCode(e))
        End Function
        ''' <summary>
        ''' Unlike the other helpers of this class, this overload wraps OpenDialog's result with New
        ''' OSDescription rather than CopyItem.
        ''' </summary>
        Private Function rx(ByVal PageName As String, ByVal PageWidth As Integer, ByVal PageHeight As Integer, ByVal PageScroll As Boolean) As OSDescription
            Return New OSDescription(New CommandService().OpenDialog(PageName, PageWidth, PageHeight, PageScroll))
        End Function
    End Class
End Class

Partial Class TextFractionsColumn
    Partial Class TextFractionsColumnControl
        ''' <summary>
        ''' Like NumericColumnControl, only three helpers, with uz's DayFactorItem result in service
        ''' and the others in service2.
        ''' </summary>
        Private Function pz(ByVal e As String) As service2
            Return CommandService.CopyItem(Of service2)(New CommandService().SessionModeItem(e))
        End Function
        Private Function uz(ByVal e As String) As service
            Return CommandService.CopyItem(Of service)(New CommandService().DayFactorItem(e))
        End Function
        Private Function qc(ByVal e As String) As service2
            Return CommandService.CopyItem(Of service2)(New CommandService().CheckUrl(e))
        End Function
    End Class
End Class

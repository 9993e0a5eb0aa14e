' Holds the data model for a multi-pallet measurement run, serialized with Newtonsoft.Json. A
' Multi owns a named list of pallets, and each pallet describes its routine, start offset, column
' and row grid, place positions and an attached file. Properties marked JsonIgnore carry working
' state only, such as paths, the current pallet and offset choices, and are not saved with the
' run.
Imports PalletFunc = PCDMIS_OI.PalletRun.Functions
Imports Newtonsoft.Json

Namespace PalletRun
Public Class Multi
    Public Property Name As String
    Public Property Pallets As ComponentModel.BindingList(Of ClsPallets)

    ''' <summary>
    ''' Newtonsoft skips JsonIgnore properties when writing and leaves them at their defaults when
    ''' reading, so only Name and Pallets round-trip through JSON.
    ''' </summary>
    <JsonIgnore>
    Public Property TempPath As String
    <JsonIgnore>
    Public Property FilePath As String
    <JsonIgnore>
    Public Property CurPallet As ClsPallets
    <JsonIgnore>
    Public Property DefinedOffset As ComponentModel.BindingList(Of Cls_StartOffset)
    <JsonIgnore>
    Public Property UseDefinedOffset As Boolean
    <JsonIgnore>
    Public Property PresetDefinedOffset As Boolean

    <JsonIgnore>
    Public Property Use As Boolean

    ''' <summary>
    ''' Describes one pallet. Columns and Rows each give an axis, a count and a spacing offset for
    ''' the grid of places.
    ''' </summary>
    Public Class ClsPallets
        Public Property PalletNumber As Integer
        Public Property PalletName As String
        Public Property Routine As String
        Public Property LoadedUsingScanner As Boolean
        Public Property Alignment As String
        Public Property Image As String
        Public Property StartOffset As ClsStartOffset
        Public Property ScanCode As String
        Public Property StartCode As String
        Public Property Columns As ClsGrid
        Public Property Rows As ClsGrid
        ''' <summary>
        ''' A BindingList raises list-change events, so bound controls see places being added or
        ''' removed.
        ''' </summary>
        Public Property Place As ComponentModel.BindingList(Of ClsPlace)
        Public Property TempValFile As ClsFile

        ''' <summary>
        ''' CfgFile and TempData exist only at runtime and are not saved.
        ''' </summary>
        <JsonIgnore>
        Public Property CfgFile As String
        <JsonIgnore>
        Public Property TempData As List(Of String)

        ''' <summary>
        ''' Columns and Rows expand through ClsGrid.ToString. For example, pallet 1 named "A" with
        ''' columns X/3/25.0 gives "1; A; X; 3; 25; ...", with doubles formatted in the current
        ''' culture.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return $"{PalletNumber}; {PalletName}; {Columns}; {Rows}"
        End Function
    End Class

    Public Class ClsStartOffset
        Public Property ID As String
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double

        Public Overrides Function ToString() As String
            Return $"{ID}; {X}; {Y}; {Z}"
        End Function
    End Class

    Public Class ClsGrid
        Public Property Axis As String
        Public Property Count As Integer
        Public Property Offset As Double

        Public Overrides Function ToString() As String
            Return $"{Axis}; {Count}; {Offset}"
        End Function
    End Class

    Public Class ClsPlace
        Public Property PlaceNumber As Integer
        Public Property Col As Integer
        Public Property Row As Integer
        Public Property Use As Boolean
        Public Property Result As EResult

        ''' <summary>
        ''' Undefined is member 0, so it is the Result of a new place and of JSON that omits Result.
        ''' </summary>
        Public Enum EResult
            Undefined
            Good
            Critical
            OOT
        End Enum

        Public Overrides Function ToString() As String
            Return $"{PlaceNumber}; {Col}; {Row}; {Use}; {Result}"
        End Function
    End Class

    ''' <summary>
    ''' Content holds the file as an array of lines and is saved with its pallet through
    ''' TempValFile.
    ''' </summary>
    Public Class ClsFile
        Public Property Name As String
        Public Property Content As String()

    End Class

    Public Overrides Function ToString() As String
        Return $"{Name}; {Pallets}"
    End Function

End Class
End Namespace

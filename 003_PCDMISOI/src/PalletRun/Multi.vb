Imports System.ComponentModel
Imports Newtonsoft.Json

Namespace PalletRun
    Public Class Multi
        Public Property Name As String
        ''' <summary>
        ''' Serialized with the multi-run. BindingList raises list-change events, so views bound to
        ''' it follow pallets being added or removed.
        ''' </summary>
        Public Property Pallets As BindingList(Of ClsPallets)

        ''' <summary>
        ''' JsonIgnore keeps this and the following runtime values out of the JSON. After loading
        ''' they stay Nothing or False until code sets them again.
        ''' </summary>
        <JsonIgnore()>
        Public Property TempPath As String
        <JsonIgnore()>
        Public Property FilePath As String
        <JsonIgnore()>
        Public Property CurPallet As ClsPallets
        <JsonIgnore()>
        Public Property DefinedOffset As BindingList(Of Cls_StartOffset)
        <JsonIgnore()>
        Public Property UseDefinedOffset As Boolean
        <JsonIgnore()>
        Public Property PresetDefinedOffset As Boolean
        <JsonIgnore()>
        Public Property Use As Boolean

        Public Overrides Function ToString() As String
            Return $"{Name}; {Pallets}"
        End Function
        Public Class ClsPallets
            Public Property PalletNumber As Integer
            Public Property PalletName As String
            Public Property Routine As String
            Public Property LoadedUsingScanner As Boolean
            Public Property Alignment As String
            Public Property Image As String
            ''' <summary>
            ''' The start offset is stored per pallet and saved with it. The DefinedOffset list
            ''' above is runtime-only and uses the separate Cls_StartOffset type.
            ''' </summary>
            Public Property StartOffset As ClsStartOffset
            Public Property ScanCode As String
            Public Property StartCode As String
            Public Property Columns As ClsGrid
            Public Property Rows As ClsGrid
            Public Property Place As BindingList(Of ClsPlace)
            ''' <summary>
            ''' Unlike CfgFile and TempData below, this file's name and content are written to the
            ''' JSON along with the pallet.
            ''' </summary>
            Public Property TempValFile As ClsFile
            <JsonIgnore()>
            Public Property CfgFile As String
            <JsonIgnore()>
            Public Property TempData As List(Of String)

            Public Overrides Function ToString() As String
                ' Nested grids print through their own ToString. For example, pallet 2 named P2
                ' with Columns (X, 4, 25.5) and Rows (Y, 3, 10) gives "2; P2; X; 4; 25.5; Y; 3;
                ' 10", with decimals in the current culture.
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
            ''' <summary>
            ''' EResult begins with Undefined as value 0, so a new place, or one loaded without a
            ''' Result, reads as Undefined.
            ''' </summary>
            Public Property Result As EResult
            Public Overrides Function ToString() As String
                Return $"{PlaceNumber}; {Col}; {Row}; {Use}; {Result}"
            End Function

            Public Enum EResult
                Undefined
                Good
                Critical
                OOT
            End Enum
        End Class
        Public Class ClsFile
            Public Property Name As String
            ''' <summary>
            ''' Serialized as a JSON array of strings, so line order in the array is kept across
            ''' save and load.
            ''' </summary>
            Public Property Content As String()
        End Class
    End Class
End Namespace

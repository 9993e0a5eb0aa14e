Imports System.IO
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports PCDMIS_OI.PalletRun
Imports PCDMIS_OI.Setting
Imports System.Windows.Forms

''' <summary>
'''  return class for the FileDlg call
''' </summary>
''' 
Public Class DlgResult
    ''' <summary>
    ''' File stays Nothing until a caller assigns it, so readers must handle Nothing.
    ''' </summary>
    Public Property Result As DialogResult
    Public Property File As String = Nothing
End Class

Public Class ClsPalletPlaces
    ''' <summary>
    ''' A BindingList raises change notifications, so bound controls follow additions and removals
    ''' of places.
    ''' </summary>
    Public Property Place As BindingList(Of PalletRun.Multi.ClsPlace)
End Class

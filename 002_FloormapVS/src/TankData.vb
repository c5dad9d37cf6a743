Imports Newtonsoft
'Big complex top level Class Variable Structure is held here representing the Tank internally
<Serializable>
Public Class TankData
    ''' <summary>
    ''' All members are Shared: one copy per application. Serializing a TankData instance writes
    ''' none of them, so save the structures themselves.
    ''' </summary>
    Public Shared NotComments As New NotInfo.Tank
    Public Shared North As New NorthDirection.North
    Public Shared Thick As New DataStruct.TankThickness
    Public Shared TEMP_North As New NorthDirection.North
    Public Shared TEMP_Thick As New DataStruct.TankThickness
    Public Shared Tank As New DataStruct.Tank  'Only variable needed when saving and loading data from disc to gui.
    ''' <summary>
    ''' Assigning Tank here copies the structure but shares its Row, Comments and other arrays, so
    ''' edits through either reach both unless the arrays are copied too.
    ''' </summary>
    Public Shared TEMP_Tank As New DataStruct.Tank
    Public Shared SecTank As New DataStruct.Tank
    Public Shared PriTank As New DataStruct.Tank
    Public Shared VacTank As New DataStruct.Tank
    Public Shared EditTank As New DataStruct.Tank
    Public Shared LayoutTank As New DataStruct.Tank

    Public Shared TEMP_VacTank As New DataStruct.Tank
    Public Shared TEMP_EditTank As New DataStruct.Tank
    Public Shared TEMP_LayoutTank As New DataStruct.Tank

    Public Shared Real_Pictures As New Pictures.Tank

    Public Shared TEMP_Real_Pictures As New Pictures.Tank
    Public Shared Outer_Annulars As New DataStruct.Outer_Annulars
    Public Shared Annular_tracks As New DataStruct.Outer_Annulars_track_data

    Public Shared TEMP_Outer_Annulars As New DataStruct.Outer_Annulars
    Public Shared TEMP_Annular_tracks As New DataStruct.Outer_Annulars_track_data
End Class

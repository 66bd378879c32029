''' <summary>
''' The folder pairs the add-in watches. The module writes it to pref.bin at shutdown and reads it
''' back at startup, so it and Pair must stay serializable.
''' </summary>
<Serializable()> _
Public Class PairHolder
    Public pairs As New ArrayList
End Class

''' <summary>
''' One Outlook folder path (segments split on "\", the first one a top-level folder) and the
''' directory its attachments are saved to. savePath ends with a separator.
''' </summary>
<Serializable()> _
Public Class Pair
    Public olFolderPath As String
    Public savePath As String
End Class

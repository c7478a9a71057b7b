''' <summary>
''' Holds one shared, process-wide map from string keys to integer counts.
''' </summary>
Friend Class LookupRegistry
    Friend Shared EntryCounts As Dictionary(Of String, Integer)
End Class

' Builds m_DifferentPropertyValues from m_CollectedData, grouping the distinct non-empty values of
' every property by its category and then its name. The index is cleared and rebuilt on each call,
' and any error is shown in a message box.
Partial Public Class PropertyColoring

    Inherits TORTERIO.PlugInLib.AbstractPlugInUC

    Private Sub GetDifferentPropertyValues()
        Try
            If m_DifferentPropertyValues Is Nothing Then
                m_DifferentPropertyValues = New Dictionary(Of String, Dictionary(Of String, HashSet(Of String)))()
            Else
                m_DifferentPropertyValues.Clear()
            End If
            If m_CollectedData IsNot Nothing Then
                For Each sPropVerID As String In m_CollectedData.Keys.ToList()
                    For Each sPropName As String In m_CollectedData(sPropVerID).Keys.ToList()
                        Dim oPropVal As TORTERIO.PropertyValue = m_CollectedData(sPropVerID)(sPropName)
                        ' A category and name entry is created even when all of its values are
                        ' empty, so such a property appears with an empty set.
                        If Not m_DifferentPropertyValues.ContainsKey(oPropVal.Category) Then
                            m_DifferentPropertyValues.Add(oPropVal.Category, New Dictionary(Of String, HashSet(Of String))())
                        End If
                        If Not m_DifferentPropertyValues(oPropVal.Category).ContainsKey(oPropVal.Name) Then
                            m_DifferentPropertyValues(oPropVal.Category).Add(oPropVal.Name, New HashSet(Of String)())
                        End If
                        ' Values that are Nothing or empty are skipped, so "Red", "Red" and ""
                        ' give the set {"Red"}.
                        If oPropVal.Value IsNot Nothing AndAlso oPropVal.Value.ToString <> String.Empty AndAlso Not m_DifferentPropertyValues(oPropVal.Category)(oPropVal.Name).Contains(CStr(oPropVal.Value)) Then
                            m_DifferentPropertyValues(oPropVal.Category)(oPropVal.Name).Add(CStr(oPropVal.Value))
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            ' An exception stops the rebuild midway and leaves the index partly filled.
            MsgBox(ex.ToString)
        End Try
    End Sub

End Class

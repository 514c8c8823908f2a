Partial Public Class fMappings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only for an exact listed name; anything else, including an empty name, returns
    ''' False.
    ''' </summary>
    Public Function IsPreDefinedSharPointListFields(ByVal strSharePointFieldName As String) As Boolean
        ' Default result, kept for any name with no matching case below.
        IsPreDefinedSharPointListFields = False

        ' String matching here follows the project's Option Compare setting. Under the default
        ' Binary mode it is exact and case-sensitive, so "title" or "Title " matches no case and
        ' the function returns False. A Nothing argument is compared as an empty string and also
        ' returns False rather than throwing.
        Select Case strSharePointFieldName
            ' "Comment" and "Comments" are separate entries, so each name must be listed on its
            ' own.
            Case "Title"
                ' Every case assigns the same True, so the order of the cases never changes the
                ' result. Adding another predefined name takes only one more Case line with its
                ' exact spelling.
                IsPreDefinedSharPointListFields = True
            Case "Comment"
                IsPreDefinedSharPointListFields = True
            Case "Body"
                IsPreDefinedSharPointListFields = True
            Case "Category"
                IsPreDefinedSharPointListFields = True
            ' Names must match in full, so "V3Comments" matches here, while a longer name that
            ' merely contains it matches no case.
            Case "V3Comments"
                IsPreDefinedSharPointListFields = True
            Case "Description"
                IsPreDefinedSharPointListFields = True
            Case "EventDate"
                IsPreDefinedSharPointListFields = True
            Case "EndDate"
                IsPreDefinedSharPointListFields = True
            Case "Facilities"
                IsPreDefinedSharPointListFields = True
            Case "Location"
                IsPreDefinedSharPointListFields = True
            Case "ParticipantsPicker"
                IsPreDefinedSharPointListFields = True
            Case "FreeBusy"
                IsPreDefinedSharPointListFields = True
            Case "StartDate"
                IsPreDefinedSharPointListFields = True
            Case "DueDate"
                IsPreDefinedSharPointListFields = True
            Case "PercentComplete"
                IsPreDefinedSharPointListFields = True
            Case "AssignedTo"
                IsPreDefinedSharPointListFields = True
            Case "Priority"
                IsPreDefinedSharPointListFields = True
            Case "Status"
                IsPreDefinedSharPointListFields = True
            ' Only the first matching case runs. Since no name is listed twice, no case hides
            ' another one further down the list.
            Case "FirstName"
                IsPreDefinedSharPointListFields = True
            Case "FullName"
                IsPreDefinedSharPointListFields = True
            Case "Email"
                IsPreDefinedSharPointListFields = True
            Case "Company"
                IsPreDefinedSharPointListFields = True
            Case "JobTitle"
                IsPreDefinedSharPointListFields = True
            Case "WorkPhone"
                IsPreDefinedSharPointListFields = True
            Case "HomePhone"
                IsPreDefinedSharPointListFields = True
            Case "CellPhone"
                IsPreDefinedSharPointListFields = True
            Case "WorkFax"
                IsPreDefinedSharPointListFields = True
            Case "WorkAddress"
                IsPreDefinedSharPointListFields = True
            Case "WorkCity"
                IsPreDefinedSharPointListFields = True
            Case "WorkState"
                IsPreDefinedSharPointListFields = True
            Case "WorkZip"
                IsPreDefinedSharPointListFields = True
            Case "WorkCountry"
                IsPreDefinedSharPointListFields = True
            Case "WebPage"
                IsPreDefinedSharPointListFields = True
            ' Tracing "Comments": it passes every earlier case, including "Comment", because each
            ' needs the whole string to be equal. Only this case sets the result to True.
            Case "Comments"
                IsPreDefinedSharPointListFields = True
        End Select
    End Function

    ''' <summary>
    ''' Clears TopMost when the form loads, overriding any TopMost value set before Load.
    ''' </summary>
    Private Sub fMappings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load fires once, before the form is first shown, so a TopMost value set later, while the
        ' form is open, is left as it is.
        Me.TopMost = False
    End Sub
End Class

Partial Class SetupEditGL
    Inherits SetupEditListing

End Class

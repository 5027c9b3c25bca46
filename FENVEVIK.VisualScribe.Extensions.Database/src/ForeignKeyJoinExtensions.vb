Friend Class ForeignKeyJoinExtensions
    ''' <summary>
    ''' Passing Columns as the parent columns and RelatedColumns as the child columns flips the
    ''' direction, so the old child table becomes the parent. The two inner flags are swapped to
    ''' match, and the argument is left unchanged.
    ''' </summary>
    Public Shared Function CreateReversedForeignKey(ByVal voFK As System.Data.ForeignKeyConstraint) As System.Data.ForeignKeyConstraint
        Dim loReversedFK As System.Data.ForeignKeyConstraint

        loReversedFK = New System.Data.ForeignKeyConstraint(voFK.ConstraintName, voFK.Columns, voFK.RelatedColumns)
        ChildIsInner(loReversedFK) = ParentIsInner(voFK)
        ParentIsInner(loReversedFK) = ChildIsInner(voFK)

        Return loReversedFK
    End Function

    ''' <summary>
    ''' A constraint with neither flag set counts as full inner, because each flag defaults to True.
    ''' </summary>
    Public Shared Function IsFullInner(ByVal voFK As System.Data.ForeignKeyConstraint) As Boolean
        Return ChildIsInner(voFK) And ParentIsInner(voFK)
    End Function


    ' we use the Child table for Joins as these are the tables in which fields are joined on
    Public Shared Property ChildIsInner(ByVal voFK As System.Data.ForeignKeyConstraint) As Boolean
        Get
            With voFK
                ' When the flag is missing it reads as True, so a constraint that was never marked
                ' is an inner join on the child side.
                If Not .ExtendedProperties.Contains("CHILDISINNER") Then
                    Return True
                Else
                    Return .ExtendedProperties.Item("CHILDISINNER")
                End If
            End With
        End Get
        Set(ByVal Value As Boolean)
            With voFK
                .ExtendedProperties.Item("CHILDISINNER") = Value
            End With
        End Set
    End Property

    ' we use the Parent table for Nulls as these are the ones that bring an alternative value instead of the Join null
    Public Shared Property ParentIsInner(ByVal voFK As System.Data.ForeignKeyConstraint) As Boolean
        Get
            With voFK
                ' When the flag is missing it reads as True, the same default as ChildIsInner.
                If Not .ExtendedProperties.Contains("PARENTISINNER") Then
                    Return True
                Else
                    Return .ExtendedProperties.Item("PARENTISINNER")
                End If
            End With
        End Get
        Set(ByVal Value As Boolean)
            With voFK
                .ExtendedProperties.Item("PARENTISINNER") = Value
            End With
        End Set
    End Property

End Class

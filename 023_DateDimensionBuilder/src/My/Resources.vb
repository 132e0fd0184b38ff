Namespace My.Resources

    ''' <summary>
    ''' The public holiday table names (the second goes with the date table ixmerix_date_dim) and
    ''' their create scripts, {0} being the table name: one for SQL Server, one for Pervasive.
    ''' </summary>
    <HideModuleName()>
    Friend Module Resources
        Friend ReadOnly Property PublicHolidayTableName As String = "public_holiday"
        Friend ReadOnly Property PublicHolidayTableNameRaltaza As String = "ixmerix_public_holiday"
        Friend ReadOnly Property CreatePublicHolidayTable As String = "CREATE TABLE [{0}] (id INT IDENTITY(1,1) PRIMARY KEY, name VARCHAR(100), day INT, month INT, years VARCHAR(50))"
        Friend ReadOnly Property CreatePublicHolidayTableRaltazaPervasive As String = "CREATE TABLE ""{0}"" (id IDENTITY PRIMARY KEY, name VARCHAR(100), day INTEGER, month INTEGER, years VARCHAR(50))"
    End Module
End Namespace

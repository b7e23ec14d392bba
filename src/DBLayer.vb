' Reads and writes stored SQL statements, their categories and their assignments to groups and
' users, by building SQL text and passing it to the data source or to an InsertUpateManager for
' the named table. Categories hold statements through kategorieID, and assignment rows in
' T_DATEN_EXPORT_ZUW point at a statement by sqlid and at a group or user. Most methods catch
' exceptions and log them, so callers get False, 0 or Nothing instead of an exception. The
' GetGruppenZuw and GetUserZuw result rows are the rows passed into the matching UpdateZuweisung
' methods.
Imports TORTERIO
Imports TORTERIO.BLL
Imports TORTERIO.XMLStructure
Imports System.Data.SqlClient
Imports DRARALIOSecure

Public Class DBLayer

    Public Shared Function GetAlleKategorien(ds As TORTERIO.XMLStructure.TORTERIODataSource) As DataTable
        Try
            ' autoid is returned a second time under the alias autoidKat, so callers can read the
            ' category key under that name; rows come sorted by category name.
            Dim strsql = "select *,autoid as autoidKat " &
                " from t_daten_export_kategorie order by kategorie"
            ' On an exception the error is logged and the function falls through, so the caller
            ' receives Nothing.
            Return ds.RunQuery(strsql)

        Catch ex As Exception
            LogHandler.LogError(GetType(DBLayer), "Fehler beim Laden der Kategorien", ex)
        End Try
    End Function

    Public Shared Function GetSQLsByKategorie(ds As TORTERIO.XMLStructure.TORTERIODataSource, KategorieID As Integer) As DataTable
        Try
            ' KategorieID is an Integer, so it is concatenated as a plain number literal with no
            ' quoting.
            Dim strsql = "select * from t_daten_export where kategorieID=" & KategorieID &
          " order by beschreibung"
            Return ds.RunQuery(strsql)

        Catch ex As Exception
            LogHandler.LogError(GetType(DBLayer), "Fehler beim Laden der SQLs ", ex)
        End Try
    End Function
    Public Shared Function GetSQLDetailsByAutoID(ds As TORTERIO.XMLStructure.TORTERIODataSource, SQLID As String) As DataTable
        Try
            ' Single quotes in SQLID are doubled so the text stays inside the quoted literal
            ' compared against autoid.
            Dim strsql = "select * from t_daten_export where autoid='" & Replace(SQLID, "'", "''") & "'"
            Return ds.RunQuery(strsql)

        Catch ex As Exception
            LogHandler.LogError(GetType(DBLayer), "Fehler beim Laden der SQLs ", ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns True after a successful update or insert, False after a logged exception. Kategorie
    ''' and beschreibung are only written on insert, and SQLAutoID is only used on update.
    ''' </summary>
    Public Shared Function InsertSQL(ds As TORTERIO.XMLStructure.TORTERIODataSource, Kategorie As String,
                                     tsql As String, beschreibung As String, SQLAutoID As Integer, Update As Boolean, IsSelectStatement As Boolean) As Boolean
        Try
            Dim oins = New InsertUpateManager(ds, "T_DATEN_EXPORT")

            oins.AddDataParameter("sqlstatement", tsql)
            oins.AddDataParameter("chuid", DRARALIOSecurityProvider.CurrentUser.ID)
            oins.AddDataParameter("chdat", Now)
            If Update Then
                ' The update path changes only the statement text, the select flag and the change
                ' user and time, for the row whose autoid equals SQLAutoID.
                oins.AddWhereParameter("autoid", SQLAutoID)
                oins.AddDataParameter("IsSelectStatement", IsSelectStatement)
                oins.PerformUpdate()
            Else
                oins.AddDataParameter("kategorieid", Kategorie)
                oins.AddDataParameter("beschreibung", beschreibung)
                oins.AddDataParameter("IsSelectStatement", IsSelectStatement)
                ' Creator and creation time are set only when the row is new, so later updates
                ' keep them.
                oins.AddDataParameter("cruid", DRARALIOSecurityProvider.CurrentUser.ID)
                oins.AddDataParameter("crdat", Now)

                oins.PerformInsert()
            End If

            Return True


        Catch ex As Exception
            LogHandler.LogError(GetType(DBLayer), "Fehler beim Speichern" & ex.Message, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The left join keeps every group, with autoidzuw Null where the group has no row for this
    ''' sqlid. cntzuw counts that group's rows for the sqlid, e.g. 0 for an unassigned group and 1
    ''' for an assigned one.
    ''' </summary>
    Public Shared Function GetGruppenZuw(ds As TORTERIODataSource, sqlid As Integer, chkzuw As Boolean) As DataTable
        Dim strsql As String = ""
        strsql = strsql & "select zuw.Autoid as autoidzuw,ixGroup.Name as grpname,ixgroup.id as grpid," + vbCrLf
        strsql = strsql & "(select COUNT(*) as cnt from T_DATEN_EXPORT_ZUW where T_DATEN_EXPORT_ZUW.GrpID = ixGroup.Id and T_DATEN_EXPORT_ZUW.sqlid=" & sqlid & ") as cntzuw "
        strsql = strsql & " from ixgroup" + vbCrLf
        strsql = strsql & "left join  T_DATEN_EXPORT_ZUW zuw  on zuw.GrpID = ixGroup.Id and zuw.SqlID = " & sqlid & vbCrLf
        If chkzuw Then
            ' With chkzuw set, only groups that already have an assignment row for sqlid are
            ' returned.
            strsql = strsql & "  where zuw.Autoid is not null" + vbCrLf
        End If
        strsql = strsql & "order by ixgroup.name"
        Return ds.RunQuery(strsql)
    End Function

    ''' <summary>
    ''' dr is a row from GetGruppenZuw and must carry grpid and autoidzuw.
    ''' </summary>
    Public Shared Function UpdateZuweisungGrp(ds As TORTERIODataSource, dr As DataRow, sqlid As Integer) As Boolean
        Try
            Dim strsql As String = "select * from t_daten_export_zuw where grpid=" & dr("grpid") & " and sqlid=" & sqlid & vbCrLf
            Dim dtzuw As DataTable = ds.RunQuery(strsql)
            Dim oins As New InsertUpateManager(ds, "T_DATEN_EXPORT_ZUW")
            ' No existing row for this group and sqlid means a new assignment is inserted.
            ' Otherwise the row whose autoid is the autoidzuw read from dr is rewritten with the
            ' same sqlid and grpid.
            If dtzuw.Rows.Count = 0 Then
                oins.AddDataParameter("sqlid", sqlid)
                oins.AddDataParameter("grpid", dr("grpid"))
                oins.PerformInsert()
            Else
                oins.AddDataParameter("sqlid", sqlid)
                oins.AddDataParameter("grpid", dr("grpid"))
                oins.AddWhereParameter("autoid", dr("autoidzuw"))
                oins.PerformUpdate()
            End If
            Return True
        Catch ex As Exception
            LogHandler.LogError(GetType(DBLayer), "Fehler beim Speichern" & ex.Message, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same shape as GetGruppenZuw, but keyed on users: ident holds the user name, userid the user
    ''' key, and autoidzuw is Null for users without an assignment to sqlid.
    ''' </summary>
    Public Shared Function GetUserZuw(ds As TORTERIODataSource, sqlid As Integer, chkzuw As Boolean) As DataTable
        Dim strsql As String = ""
        strsql = strsql & "select zuw.Autoid as autoidzuw,ixuser.Name as ident   ,ixuser.id as userid," + vbCrLf
        strsql = strsql & "(select COUNT(*) as cnt from T_DATEN_EXPORT_ZUW where T_DATEN_EXPORT_ZUW.userID = ixuser.Id and  T_DATEN_EXPORT_ZUW.sqlid = " & sqlid & "   ) as cntzuw  from ixuser" + vbCrLf
        strsql = strsql & "left join  T_DATEN_EXPORT_ZUW zuw  on zuw.userID = ixuser.Id and zuw.SqlID =  " & sqlid & vbCrLf
        If chkzuw Then
            strsql = strsql & "  where zuw.Autoid is not null" + vbCrLf
        End If
        strsql = strsql & "order by ixuser.name"
        Return ds.RunQuery(strsql)
    End Function

    ''' <summary>
    ''' dr is a row from GetUserZuw and must carry userid and autoidzuw. An insert happens when no
    ''' row for this user and sqlid exists; otherwise the row named by autoidzuw is updated.
    ''' </summary>
    Public Shared Function UpdateZuweisungUser(ds As TORTERIODataSource, dr As DataRow, sqlid As Integer) As Boolean
        Try
            Dim strsql As String = "select * from t_daten_export_zuw where userid=" & dr("userid") & " and sqlid=" & sqlid & vbCrLf
            Dim dtzuw As DataTable = ds.RunQuery(strsql)
            Dim oins As New InsertUpateManager(ds, "T_DATEN_EXPORT_ZUW")
            If dtzuw.Rows.Count = 0 Then
                oins.AddDataParameter("sqlid", sqlid)
                oins.AddDataParameter("userid", dr("userid"))
                oins.PerformInsert()
            Else
                oins.AddDataParameter("sqlid", sqlid)
                oins.AddDataParameter("userid", dr("userid"))
                oins.AddWhereParameter("autoid", dr("autoidzuw"))
                oins.PerformUpdate()
            End If
            Return True
        Catch ex As Exception
            LogHandler.LogError(GetType(DBLayer), "Fehler beim Speichern" & ex.Message, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes a single assignment row by its own autoid, whether it belongs to a group or a user.
    ''' </summary>
    Public Shared Function DelZuweisungUserGrp(ds As TORTERIODataSource, autoid As Integer) As Boolean
        Try
            Dim strsql = "delete from t_daten_export_zuw where autoid=" & autoid
            ds.ExcecuteNonQuery(strsql)
            Return True
        Catch ex As Exception
            LogHandler.LogError(GetType(DBLayer), "Fehler beim Löschen" & ex.Message, ex)
            Return False
        End Try
    End Function



    ''' <summary>
    ''' The new key is taken as the largest autoid in the category table after the insert. If an
    ''' exception is logged, the Integer result falls back to 0.
    ''' </summary>
    Public Shared Function InsertKategorie(ds As TORTERIO.XMLStructure.TORTERIODataSource, Kategoriename As String) As Integer
        Try
            Dim oins = New InsertUpateManager(ds, "T_daten_export_kategorie")
            oins.AddDataParameter("kategorie", Kategoriename)
            oins.PerformInsert()
            Dim strsql = "select max(autoid) as maxid from T_daten_export_kategorie"
            Return ds.GetValue(strsql, "maxid")

        Catch ex As Exception
            LogHandler.LogError(GetType(DBLayer), "Fehler beim Anlegen der Kategorie" & ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Creates a row holding only category and description and returns the largest autoid as its
    ''' key, or 0 after a logged exception.
    ''' </summary>
    Public Shared Function InsertSQL(ds As TORTERIO.XMLStructure.TORTERIODataSource, SQLBeschreibung As String, KategorieID As Integer) As Integer
        Try
            Dim oins = New InsertUpateManager(ds, "T_daten_export")
            oins.AddDataParameter("KategorieID", KategorieID)
            oins.AddDataParameter("beschreibung", SQLBeschreibung)
            oins.PerformInsert()
            Dim strsql = "select max(autoid) as maxid from T_daten_export"
            Return ds.GetValue(strsql, "maxid")

        Catch ex As Exception
            LogHandler.LogError(GetType(DBLayer), "Fehler beim Anlegen des SQL" & ex.Message, ex)
        End Try
    End Function

    Public Shared Function UpdateNodeLevel1(ds As TORTERIO.XMLStructure.TORTERIODataSource, Kategorie As String, KategorieID As Integer) As Boolean
        Try
            ' Single quotes in the new name are doubled before it goes into the literal.
            Dim strsql = "update t_daten_export_kategorie set kategorie='" & Replace(Kategorie, "'", "''") & "' where autoid=" & KategorieID
            ds.ExcecuteNonQuery(strsql)
            Return True
        Catch ex As Exception
            LogHandler.LogError(GetType(DBLayer), "Fehler beim Anlegen der Kategorie" & ex.Message, ex)
            Return False
        End Try
    End Function
    Public Shared Function UpdateNodeLevel2(ds As TORTERIO.XMLStructure.TORTERIODataSource, sqlBeschreibung As String, SQLID As Integer) As Boolean
        Try
            Dim strsql = "update t_daten_export set beschreibung='" & Replace(sqlBeschreibung, "'", "''") & "' where autoid=" & SQLID
            ds.ExcecuteNonQuery(strsql)
            Return True
        Catch ex As Exception
            LogHandler.LogError(GetType(DBLayer), "Fehler beim Anlegen des SQL" & ex.Message, ex)
            Return False
        End Try
    End Function

    Public Shared Function DeleteSQLByAutoid(ds As TORTERIO.XMLStructure.TORTERIODataSource, SQLID As Integer) As Boolean
        Try

            ' Only the statement row is deleted here; assignment rows in T_DATEN_EXPORT_ZUW are
            ' not touched.
            Dim strsql = "delete t_daten_export  where autoid=" & SQLID
            ds.ExcecuteNonQuery(strsql)
            Return True
        Catch ex As Exception
            LogHandler.LogError(GetType(DBLayer), "Fehler beim Anlegen des SQL" & ex.Message, ex)
            Return False
        End Try
    End Function

    Public Shared Function DeleteKategorieByKategorieID(ds As TORTERIO.XMLStructure.TORTERIODataSource, KatID As Integer) As Boolean
        Try
            ' The category row is deleted first. The two later deletes use only KatID, so they
            ' still find their rows.
            Dim strsql = "delete from t_daten_export_kategorie where autoid=" & KatID
            ds.ExcecuteNonQuery(strsql)
            ' Assignments must go before the statements, because this subquery finds them through
            ' t_daten_export rows with this kategorieid.
            strsql = "delete from t_daten_export_zuw where sqlid in (select autoid from t_daten_export where Kategorieid=" & KatID & ")"
            ds.ExcecuteNonQuery(strsql)
            strsql = "delete from t_daten_export where kategorieid = " & KatID
            ds.ExcecuteNonQuery(strsql)
            Return True
        Catch ex As Exception
            LogHandler.LogError(GetType(DBLayer), "Fehler beim Anlegen des SQL" & ex.Message, ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Files free SQL text under the category "Freie Eingabe", creating that category on first use,
    ''' and names the entry "Freies SQL_" followed by the next number.
    ''' </summary>
    Public Shared Function InsertFeieEingabe(ds As TORTERIO.XMLStructure.TORTERIODataSource, SQLText As String, IsSelectStatement As Boolean) As Boolean
        Try
            Dim strsql = "select * from t_daten_export_kategorie where Kategorie='Freie Eingabe'"

            Dim dt = ds.RunQuery(strsql)
            If dt.Rows.Count = 0 Then
                strsql = "insert into t_daten_Export_kategorie(Kategorie) values('Freie Eingabe')"
                ds.ExcecuteNonQuery(strsql)
            End If
            strsql = "select * from t_daten_Export_kategorie  where Kategorie='Freie Eingabe'"
            ' Reads the category key again after the optional insert, so both the existing and the
            ' new case end up with katid.
            Dim katid As Integer = ds.GetValue(strsql, "Autoid")
            ' "Freies SQL_" is 11 characters long, so substring from position 12 with length 3
            ' takes up to three digits of the number. Sorting by length first puts "10" ahead of
            ' "9", giving the numeric maximum for up to three digits.
            strsql = "select * ,substring(beschreibung,12,3) as maxid from t_daten_export where beschreibung like 'Freies SQL%'" &
                " order by len(substring(beschreibung,12,3)) desc, substring(beschreibung,12,3) desc"
            Dim dtmaxid = ds.RunQuery(strsql)
            Dim maxid = 0
            If dtmaxid.Rows.Count > 0 Then
                ' maxid is an Integer, so the suffix text converts implicitly. For "Freies SQL_10"
                ' it becomes 10, and a non-numeric suffix throws into the Catch.
                maxid = dtmaxid.Rows(0)("maxid")
            End If

            ' The + binds tighter than &, so with maxid 10 the description becomes "Freies
            ' SQL_11". katid goes into the String parameter Kategorie, and Update False selects
            ' the insert path. The Boolean returned by InsertSQL is not checked here.
            InsertSQL(ds, katid, SQLText, "Freies SQL_" & maxid + 1, 0, False, IsSelectStatement)

            Return True
        Catch ex As Exception
            ' Errors here are shown through ShowError instead of only logged, and the function
            ' then returns False by default.
            LogHandler.ShowError(GetType(DBLayer), "Fehler beim Einfügen des Freien Eingabe " & ex.Message, ex)
        End Try

    End Function

End Class

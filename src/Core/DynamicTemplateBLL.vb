Namespace Cylaza.Sysatro.CAS.Core
    ' Keeps the templates and their controls in the database named by the connection string "EMR".
    Public Class DynamicTemplateBLL

        ''' <summary>
        ''' Each helper opens its own connection from the "EMR" connection string, and Query and
        ''' Execute dispose of it when they finish, so no connection or transaction is shared
        ''' between two calls of this class.
        ''' </summary>
        Private Function Open() As MySqlConnection
            Dim conn As New MySqlConnection(ConfigurationManager.ConnectionStrings("EMR").ConnectionString)
            conn.Open()
            Return conn
        End Function

        Private Function Command(conn As MySqlConnection, sql As String, ParamArray values() As Object) As MySqlCommand
            Dim cmd As New MySqlCommand(sql, conn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            Return cmd
        End Function

        ''' <summary>
        ''' DataTable.Load reads the whole result before the Using block closes the connection, so
        ''' the returned table stays usable afterwards.
        ''' </summary>
        Private Function Query(sql As String, ParamArray values() As Object) As DataTable
            Using conn As MySqlConnection = Open()
                Dim table As New DataTable
                table.Load(Command(conn, sql, values).ExecuteReader())
                Return table
            End Using
        End Function

        ''' <summary>
        ''' Returns the count of affected rows, and the callers compare it with the count they
        ''' expect: 1 for an insert or an edit, 2 for a swap.
        ''' </summary>
        Private Function Execute(sql As String, ParamArray values() As Object) As Integer
            Using conn As MySqlConnection = Open()
                Return Command(conn, sql, values).ExecuteNonQuery()
            End Using
        End Function

        ' NULL for the top level, which the page passes as 0.
        Private Shared Function Parent(slno As Integer) As Object
            ' Because Nothing binds as DBNull in Command, a top-level control is stored with a
            ' NULL parent, and the <=> comparisons below match it with the other top-level rows.
            Return If(slno = 0, Nothing, CObj(slno))
        End Function

        ''' <summary>
        ''' The filter is wrapped in % on both sides, so an empty filter lists every template,
        ''' ordered by description.
        ''' </summary>
        Public Function GetTemplateList(filter As String) As DataTable
            Return Query("SELECT ECN_TYPE AS EcnType, ECC_TEMPDESC AS EccTempDesc FROM DYNAMIC_TEMPLATE " &
                         "WHERE ECC_TEMPDESC LIKE CONCAT('%', @p0, '%') ORDER BY ECC_TEMPDESC", filter)
        End Function

        ''' <summary>
        ''' Trimming the argument matches how CreateNewTemplate stores names, so "Vitals " and
        ''' "Vitals" count as the same name.
        ''' </summary>
        Public Function CheckIfTemplateNameExist(name As String) As Boolean
            Return Query("SELECT 1 FROM DYNAMIC_TEMPLATE WHERE ECC_TEMPDESC = TRIM(@p0)", name).Rows.Count > 0
        End Function

        ''' <summary>
        ''' Sets EcnType on the given dto and returns that same object; on a MySqlException it
        ''' returns Nothing instead.
        ''' </summary>
        Public Function CreateNewTemplate(dto As DynamicTemplateDto) As DynamicTemplateDto
            Try
                Using conn As MySqlConnection = Open()
                    Dim cmd As MySqlCommand = Command(conn, "INSERT INTO DYNAMIC_TEMPLATE (ECC_TEMPDESC) VALUES (TRIM(@p0))", dto.EccTemplateDesc)
                    cmd.ExecuteNonQuery()
                    ' LastInsertedId is the auto-increment id produced by this insert on this
                    ' connection.
                    dto.EcnType = CInt(cmd.LastInsertedId)
                    Return dto
                End Using
            Catch ex As MySqlException
                Return Nothing
            End Try
        End Function

        ' The controls of a template, depth first, siblings by their order; Level 1 is the top.
        Public Function GenerateTreeForTemplateType(type As String) As DataTable
            ' The anchor takes the top-level rows, and each recursive step adds their children
            ' with Level + 1. PATH joins every ancestor's order, zero-padded to 10 digits, so
            ' sorting it as text gives depth-first order. For example, A with order 1 gives
            ' "0000000001", its child with order 2 gives "00000000010000000002", and both sort
            ' before B with order 2, "0000000002". Val takes the leading number of the type
            ' string.
            Return Query("WITH RECURSIVE TREE AS (" &
                         "SELECT ECN_SLNO, ECN_PARENTSLNO, ECC_DESC, ECC_CONTROLTYPE, ECC_CONTROLDATA, 1 AS Level, " &
                         "CAST(LPAD(ECN_ORDER, 10, '0') AS CHAR(2000)) AS PATH FROM DYNAMIC_TEMPLATE_CONTROL " &
                         "WHERE ECN_TYPE = @p0 AND ECN_PARENTSLNO IS NULL " &
                         "UNION ALL SELECT C.ECN_SLNO, C.ECN_PARENTSLNO, C.ECC_DESC, C.ECC_CONTROLTYPE, C.ECC_CONTROLDATA, T.Level + 1, " &
                         "CONCAT(T.PATH, LPAD(C.ECN_ORDER, 10, '0')) FROM DYNAMIC_TEMPLATE_CONTROL C JOIN TREE T ON C.ECN_PARENTSLNO = T.ECN_SLNO) " &
                         "SELECT ECN_SLNO, ECN_PARENTSLNO, ECC_DESC, ECC_CONTROLTYPE, ECC_CONTROLDATA, Level FROM TREE ORDER BY PATH", Val(type))
        End Function

        Public Function GetControlProperty(dto As DynamicTemplateDto) As DynamicTemplateDto
            ' A NULL parent comes back as 0, the same value the page uses for the top level.
            Dim rows As DataRowCollection = Query("SELECT ECC_DESC, ECC_CONTROLTYPE, ECC_CONTROLDATA, IFNULL(ECN_PARENTSLNO, 0) AS PARENT, ECN_ORDER " &
                                                  "FROM DYNAMIC_TEMPLATE_CONTROL WHERE ECN_SLNO = @p0", dto.EcnSlno).Rows
            ' When no control has that EcnSlno, the dto is returned unchanged.
            If rows.Count = 0 Then Return dto
            dto.EccDesc = rows(0)("ECC_DESC").ToString()
            dto.EccControlType = rows(0)("ECC_CONTROLTYPE").ToString()
            dto.EccControlData = rows(0)("ECC_CONTROLDATA").ToString()
            dto.EcnParentSlno = Convert.ToInt32(rows(0)("PARENT"))
            dto.EcnOrder = Convert.ToInt32(rows(0)("ECN_ORDER"))
            Return dto
        End Function

        ' A new control after its last sibling where EcnSlno is 0; else the edit of that control.
        Public Function AddControl(dto As DynamicTemplateDto) As Boolean
            ' An aggregate without GROUP BY always yields one row, so the insert adds exactly one
            ' control even when it has no siblings: MAX is then NULL and the order starts at 1.
            ' With siblings at orders 1, 2 and 5, the new control gets 6. The <=> operator lets a
            ' NULL parent match the other top-level controls, which = would not.
            If dto.EcnSlno = 0 Then
                Return Execute("INSERT INTO DYNAMIC_TEMPLATE_CONTROL (ECN_TYPE, ECN_PARENTSLNO, ECN_ORDER, ECC_DESC, ECC_CONTROLTYPE, ECC_CONTROLDATA, ECC_USERCODE) " &
                               "SELECT @p0, @p1, IFNULL(MAX(ECN_ORDER), 0) + 1, @p2, @p3, @p4, @p5 FROM DYNAMIC_TEMPLATE_CONTROL " &
                               "WHERE ECN_TYPE = @p0 AND ECN_PARENTSLNO <=> @p1",
                               dto.EcnType, Parent(dto.EcnParentSlno), dto.EccDesc, dto.EccControlType, dto.EccControlData, dto.EccUserCode) = 1
            End If
            ' An edit keeps the type, parent and order; it returns False when no control has that
            ' EcnSlno.
            Return Execute("UPDATE DYNAMIC_TEMPLATE_CONTROL SET ECC_DESC = @p1, ECC_CONTROLTYPE = @p2, ECC_CONTROLDATA = @p3, ECC_USERCODE = @p4 WHERE ECN_SLNO = @p0",
                           dto.EcnSlno, dto.EccDesc, dto.EccControlType, dto.EccControlData, dto.EccUserCode) = 1
        End Function

        ' The controls inside go with it (ON DELETE CASCADE).
        Public Function RemoveControl(dto As DynamicTemplateDto) As Boolean
            Return Execute("DELETE FROM DYNAMIC_TEMPLATE_CONTROL WHERE ECN_SLNO = @p0", dto.EcnSlno) > 0
        End Function

        Public Function MoveControlUp(dto As DynamicTemplateDto) As Boolean
            ' "<" with DESC picks the highest order below the control's own, which is the sibling
            ' drawn just above it.
            Return SwapWithSibling(dto.EcnSlno, "<", "DESC")
        End Function

        Public Function MoveControlDown(dto As DynamicTemplateDto) As Boolean
            ' ">" with ASC picks the lowest order above the control's own, which is the sibling
            ' drawn just below it.
            Return SwapWithSibling(dto.EcnSlno, ">", "ASC")
        End Function

        ' Swaps the order of a control with its nearest sibling on the given side.
        Private Function SwapWithSibling(slno As Integer, side As String, direction As String) As Boolean
            ' The self-join keeps to the same template and the same parent, and <=> lets top-level
            ' controls pair too. When no sibling lies on that side, no row comes back and nothing
            ' is written.
            Dim sibling As DataRowCollection = Query("SELECT S.ECN_SLNO, S.ECN_ORDER, C.ECN_ORDER AS OWN_ORDER FROM DYNAMIC_TEMPLATE_CONTROL C " &
                                                     "JOIN DYNAMIC_TEMPLATE_CONTROL S ON S.ECN_TYPE = C.ECN_TYPE AND S.ECN_PARENTSLNO <=> C.ECN_PARENTSLNO " &
                                                     "AND S.ECN_ORDER " & side & " C.ECN_ORDER WHERE C.ECN_SLNO = @p0 ORDER BY S.ECN_ORDER " & direction & " LIMIT 1", slno).Rows
            If sibling.Count = 0 Then Return False
            ' A single UPDATE exchanges the two orders, so controls at orders 3 and 2 end at 2 and
            ' 3. It succeeds only when both rows changed; orders are exchanged, never renumbered.
            Return Execute("UPDATE DYNAMIC_TEMPLATE_CONTROL SET ECN_ORDER = IF(ECN_SLNO = @p0, @p1, @p2) WHERE ECN_SLNO IN (@p0, @p3)",
                           slno, sibling(0)("ECN_ORDER"), sibling(0)("OWN_ORDER"), sibling(0)("ECN_SLNO")) = 2
        End Function
    End Class
End Namespace

' Searches limit requests and their transaction history in the limit database, returning each
' result in a FuncResponse whose bStatus, Msg and oRetObject carry success, a user message and a
' DataTable. One search passes every criterion to a stored procedure. The other builds SQL text
' that pivots each request's transaction amounts by status, scopes rows to the login's branch or
' entity lineage, then narrows by criteria and latest status, escaping quoted values through
' SqlText. Smaller helpers check for a status-17 transaction, load display details for an entity
' and pass cheque-image lookups to g_oClsUserLimit. Every public method logs exceptions through
' ErrorLog instead of letting them escape.
Imports ClassLibrary
Imports xHawkEyeStructures

Partial Public Class clsLimit

    ''' <summary>
    ''' Sends every SearchLimitRequest field to PROC_FetchLimitRequestACC, so all filtering happens
    ''' inside the procedure. bStatus is True only when a table with at least one row comes back. A
    ''' Nothing table and an empty table give different messages, and any exception gives "Failed to
    ''' Process Request".
    ''' </summary>
    Public Function FetchLimitRequestACC(ByVal oSearchRequest As xHawkEyeStructures.clsLimit.SearchLimitRequest) As mdlStructure.FuncResponse
        Dim RetValue As New mdlStructure.FuncResponse
        RetValue = New mdlStructure.FuncResponse
        Dim ErrorMsg As String = ""
        Try
            ' bStatus starts False, so every outcome except the success branch reports failure.
            RetValue.bStatus = False
            Dim Data As DataTable
            Dim ADO As New clsADO
            Data = Nothing
            ADO.BuildNewSQLCommand("PROC_FetchLimitRequestACC")
            ' bAll goes in as an Int parameter and bDate, below, as a VarChar; the procedure
            ' decides how each flag is read.
            ADO.AddParameterToSQLCommand(SqlDbType.Int, "@All", oSearchRequest.bAll, ParameterDirection.Input)
            ADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@status", oSearchRequest.Status, ParameterDirection.Input)
            ADO.AddParameterToSQLCommand(SqlDbType.Int, "@verified", oSearchRequest.iVerified, ParameterDirection.Input)
            ADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@loginid", oSearchRequest.LoginID, ParameterDirection.Input)
            ADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchID", oSearchRequest.BranchID, ParameterDirection.Input)
            ADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ProdType", oSearchRequest.ProdType, ParameterDirection.Input)
            ADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@PayMode", oSearchRequest.PayMode, ParameterDirection.Input)
            ADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@CustId", oSearchRequest.CustId, ParameterDirection.Input)
            ADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@AmtGreaterThan", oSearchRequest.AmtGreaterThan, ParameterDirection.Input)
            ADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@AmtLessThan", oSearchRequest.AmtLessThan, ParameterDirection.Input)
            ADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ChqRefNo", oSearchRequest.ChqRefNo, ParameterDirection.Input)
            ADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", oSearchRequest.Segment, ParameterDirection.Input)
            ADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BankName", oSearchRequest.BankName, ParameterDirection.Input)
            ADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@isDate", oSearchRequest.bDate, ParameterDirection.Input)
            ' Both dates pass through D2N and are sent as BigInt, the same numeric form the inline
            ' query in FetchLimitRequestACCEXLD compares ReqDateTime against.
            ADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@FromDate", D2N(oSearchRequest.FromDate), ParameterDirection.Input)
            ADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@ToDate", D2N(oSearchRequest.ToDate), ParameterDirection.Input)

            ' Gives the procedure up to 300 seconds; a timeout raises an exception that ends in
            ' the catch block.
            ADO.SQLCommand.CommandTimeout = 300
            Data = ADO.GetDataTableFromSP(LimitConnectionString)
            ' Nothing means the call produced no table at all, which gets a different message from
            ' a table with zero rows.
            If Not IsNothing(Data) Then
                If Data.Rows.Count < 1 Then
                    RetValue.Msg = "No Limit Details found"
                Else
                    RetValue.bStatus = True
                    RetValue.Msg = ""
                    ' The DataTable travels back as oRetObject, and callers read it from there
                    ' only when bStatus is True.
                    RetValue.oRetObject = Data
                End If
            Else
                RetValue.Msg = "Unable to get limit Details"
            End If

            Return RetValue
        Catch ex As Exception
            ' The exception is logged, and the caller sees only the generic message.
            Call ErrorLog(ex)
            RetValue.bStatus = False
            RetValue.Msg = "Failed to Process Request"
            Return RetValue
        End Try
    End Function

    ''' <summary>
    ''' Builds and runs an inline query over the same limit tables. With bAll set, only login
    ''' scoping and the latest-row rule apply. Otherwise the Status value shapes both the pivot and
    ''' the tail, and each non-blank criterion adds an AND condition. Results are classified as in
    ''' FetchLimitRequestACC.
    ''' </summary>
    Public Function FetchLimitRequestACCEXLD(ByVal oSearchRequest As xHawkEyeStructures.clsLimit.SearchLimitRequest) As mdlStructure.FuncResponse
        Dim RetValue As New mdlStructure.FuncResponse
        RetValue = New mdlStructure.FuncResponse
        Dim ErrorMsg As String = ""
        Try
            RetValue.bStatus = False
            Dim sQuery As String
            Dim Data As DataTable
            Dim ADO As New clsADO

            Data = Nothing

            ' Resolved before either branch. A value of "" or "0" means the login has no single
            ' branch, so scoping falls back to entity lineage. A Nothing LoginID throws on Trim
            ' and ends in the catch block.
            Dim sUserBranch As String = GetBranchIDFORLogin(oSearchRequest.LoginID.Trim())
            If oSearchRequest.bAll Then
                ' Checks whether the login is itself an EntityId. This picks between matching
                ' lineage on the login directly and matching through BACKOFFICELOGIN further down.
                Dim sUserCheckQuery As String = "SELECT DISTINCT(EntityId) FROM EntityMaster WHERE EntityId='" & SqlText(oSearchRequest.LoginID.Trim) & "'"
                Dim dt As New DataTable
                dt = ADO.GetDataTable(sUserCheckQuery, LimitConnectionString)

                ' Innermost, each transaction row except statuses 10, 14 and 16 puts its AMT into
                ' one of seven columns by status (1, 2, 5, 6, 7, 8, 9), and these are summed per
                ' REQID. FINAL then derives the statuses, APPAMT and AMT. APPAMT example: BMAPP
                ' 800 with every other sum 0 gives 800 - 0 = 800. BMAPP 800, RMSAPP 600 and ACCUPD
                ' 600 give 600: BMAPP is zeroed once RMSAPP > 0, and since 600 is not > 600 ACCUPD
                ' is taken, minus 0. Joining LRT yields one row per transaction.
                sQuery = "SELECT LSM.StatusCode,LSM.StatusDesc,LPD.REQAMT REQAMTN,LT.REQID,FINAL.APPAMT,FINAL.AMT,* FROM(
 SELECT REQID, REQAMT,BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ 
,CASE WHEN ACCUPD<>0 AND ACCBOU=0 AND ACCREJ=0 THEN 'UPDATED' ELSE CASE WHEN ACCBOU <> 0 AND ACCREJ=0 AND ACCUPD=0 THEN 'BOUNCED' ELSE CASE WHEN ACCREJ <> 0  AND ACCBOU=0 AND ACCUPD=0  THEN 'REJECTED' 
 ELSE '0' END END END ACCSTATUS 
,CASE WHEN RMSAPP<>0 THEN 'APPROVED' ELSE CASE WHEN RMSREJ<>0 THEN 'REJECTED' ELSE CASE WHEN RMSAPP=0 
 AND RMSREJ=0 THEN '0' END END END RMSSTATUS 
,((CASE WHEN ((CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END)>RMSAPP 
 AND (CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END) > ACCUPD) THEN 
 (CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END) ELSE CASE WHEN RMSAPP >ACCUPD THEN RMSAPP ELSE ACCUPD END END )- 
 (CASE WHEN (RMSREJ>ACCBOU AND RMSREJ>ACCREJ) THEN RMSREJ ELSE CASE WHEN ACCBOU >ACCREJ THEN ACCBOU ELSE ACCREJ END END )) APPAMT 
 ,CASE WHEN DBO.GETMAX(ACCUPD,ACCBOU,ACCREJ)>0 THEN 0 Else	CASE WHEN DBO.GETMAX(RMSAPP,RMSREJ,0)>0 
 THEN CASE WHEN (BMAPP-(CASE WHEN RMSAPP>RMSREJ THEN RMSAPP ELSE 0 END ))=0	THEN REQAMT-BMAPP
 Else BMAPP-CASE WHEN RMSAPP>RMSREJ THEN RMSAPP ELSE 0 END END Else REQAMT-BMAPP END END AMT FROM 
 (SELECT REQID,REQAMT,BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ 
 FROM 
 (SELECT REQID,SUM(INITIALAMT) REQAMT,SUM(BMAPPROVED) BMAPP,SUM(RMSAPPROVED) RMSAPP,SUM(RMSREJECTED) RMSREJ 
 ,SUM(ACCUPDATED) ACCUPD,SUM(ACCBOUNCED) ACCBOU,SUM(ACCREJECTED) ACCREJ FROM (SELECT REQID 
 ,CASE WHEN STATUS =1 THEN AMT ELSE 0 END INITIALAMT,CASE WHEN STATUS =2 THEN AMT ELSE 0 END BMAPPROVED 
 ,CASE WHEN STATUS =5 THEN AMT ELSE 0 END RMSAPPROVED ,CASE WHEN STATUS =6 THEN AMT ELSE 0 END RMSREJECTED 
 ,CASE WHEN STATUS =7 THEN AMT ELSE 0 END ACCUPDATED,CASE WHEN STATUS =8 THEN AMT ELSE 0 END ACCBOUNCED 
 ,CASE WHEN STATUS =9 THEN AMT ELSE 0 END ACCREJECTED FROM Limitrequesttransaction WHERE Status NOT IN (10,14,16)  ) AS T 
 GROUP BY T.REQID) AS T1 )AS T2 WHERE T2.REQID<>0) AS FINAL INNER JOIN LIMITREQUEST LT ON LT.REQID = FINAL.REQID 
 INNER JOIN LIMITREQUESTPAYMENTDETAILS LPD ON LPD.REQID = FINAL.REQID INNER JOIN Limitrequesttransaction LRT ON LRT.REQID = FINAL.REQID  INNER JOIN LimitStatusMaster LSM ON LSM.StatusCode=LRT.Status 
"

                ' An EntityId login reaches the customers whose client entity has the login
                ' between backslashes in its Lineage. A login with a branch is limited to that
                ' branch instead.
                If Not IsNothing(dt) And dt.Rows.Count > 0 Then
                    If sUserBranch = "" Or sUserBranch = "0" Then
                        sQuery = sQuery & " WHERE BRANCHID IN ( SELECT DISTINCT(BRANCHID) FROM CUSTOMERMASTER WHERE CLIENTCODE IN (  SELECT entityid FROM entitymaster WHERe Lineage LIKE '%\' +  '" & SqlText(oSearchRequest.LoginID.Trim) & "' + '\%'))  " & vbCrLf

                    Else
                        sQuery = sQuery & " WHERE  BranchId = '" & SqlText(sUserBranch) & "' " & vbCrLf
                    End If

                Else
                    ' A login that is not an EntityId is matched through BACKOFFICELOGIN unless it
                    ' has a branch.
                    If sUserBranch = "" Or sUserBranch = "0" Then
                        ' Every ENTITYID whose BACKOFFICELOGIN matches is joined, so the lineage of
                        ' each of them is searched.
                        sQuery = sQuery & " WHERE BRANCHID IN (  SELECT DISTINCT(BRANCHID) FROM CUSTOMERMASTER WHERE CLIENTCODE IN ( SELECT EM.entityid FROM entitymaster EM INNER JOIN ENTITYMASTER BO ON EM.Lineage LIKE '%\' + BO.ENTITYID + '\%' WHERE BO.BACKOFFICELOGIN LIKE '%\' + '" & SqlText(oSearchRequest.LoginID.Trim) & "' + '\%' )) " & vbCrLf

                    Else
                        sQuery = sQuery & " WHERE  BranchId = '" & SqlText(sUserBranch) & "' " & vbCrLf
                    End If

                End If
                ' Keeps, for each request, only the joined row whose status is the highest among
                ' rows at its latest UpdatedOn, ignoring statuses 10, 14 and 17. It also keeps
                ' only requests that have a status-14 row. Because FINAL.REQID = LROUT.REQID
                ' leaves at most one group, the subquery yields one value or none; with none the
                ' comparison is NULL and the row drops out.
                sQuery = sQuery & " AND STATUS = (" & vbCrLf
                sQuery = sQuery & "  SELECT MAX(STATUS) FROM LIMITREQUESTTRANSACTION LROUT WITH(NOLOCK)" & vbCrLf
                sQuery = sQuery & " WHERE LROUT.UPDATEDON = LRT.UPDATEDON AND " & vbCrLf
                sQuery = sQuery & " UPDATEDON =(" & vbCrLf
                sQuery = sQuery & " SELECT MAX(UPDATEDON) FROM LIMITREQUESTTRANSACTION LRIIN WITH(NOLOCK) " & vbCrLf
                sQuery = sQuery & " WHERE LRIIN.REQID = LROUT.REQID AND STATUS NOT IN (10,14,17))" & vbCrLf
                sQuery = sQuery & " AND STATUS NOT IN (10,14,17) " & vbCrLf
                sQuery = sQuery & " AND FINAL.REQID = LROUT.REQID" & vbCrLf
                sQuery = sQuery & " AND REQID IN ( SELECT REQID FROM  LIMITREQUESTTRANSACTION LRIIN WITH(NOLOCK) WHERE STATUS = 14)" & vbCrLf
                sQuery = sQuery & " GROUP BY REQID )" & vbCrLf

            Else
                ' Same login check as the bAll branch. The query text is then split so that REQID
                ' selection can depend on Status.
                Dim sUserCheckQuery As String = "SELECT DISTINCT(EntityId) FROM EntityMaster WHERE EntityId='" & SqlText(oSearchRequest.LoginID.Trim) & "'"
                Dim dt As New DataTable
                dt = ADO.GetDataTable(sUserCheckQuery, LimitConnectionString)
                ' Same pivot as the bAll branch with one difference in ACCSTATUS: BOUNCED here
                ' needs only ACCREJ = 0 and REJECTED only ACCBOU = 0, with ACCUPD ignored. The
                ' FROM is left open so the next step can choose how REQID is selected.
                sQuery = "SELECT LSM.StatusCode,LSM.StatusDesc,LPD.REQAMT REQAMTN,LT.REQID,FINAL.APPAMT,FINAL.AMT,* FROM(
 SELECT REQID, REQAMT,BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ 
,CASE WHEN ACCUPD<>0 AND ACCBOU=0 AND ACCREJ=0 THEN 'UPDATED' ELSE CASE WHEN ACCBOU <> 0 AND ACCREJ=0 THEN 'BOUNCED' ELSE CASE WHEN ACCREJ <> 0 AND ACCBOU=0 
 THEN 'REJECTED' ELSE '0' END END END ACCSTATUS 
,CASE WHEN RMSAPP<>0 THEN 'APPROVED' ELSE CASE WHEN RMSREJ<>0 THEN 'REJECTED' ELSE 
 CASE WHEN RMSAPP=0 AND RMSREJ=0 THEN '0' END END END RMSSTATUS 
,((CASE WHEN ((CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END)>RMSAPP 
 AND (CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END) > ACCUPD) THEN 
 (CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END) ELSE CASE WHEN RMSAPP >ACCUPD THEN RMSAPP ELSE ACCUPD END END )- 
 (CASE WHEN (RMSREJ>ACCBOU AND RMSREJ>ACCREJ) THEN RMSREJ ELSE CASE WHEN ACCBOU >ACCREJ THEN ACCBOU ELSE ACCREJ END END )) APPAMT 
 ,CASE WHEN DBO.GETMAX(ACCUPD,ACCBOU,ACCREJ)>0 THEN 0 Else	CASE WHEN DBO.GETMAX(RMSAPP,RMSREJ,0)>0 
 THEN CASE WHEN (BMAPP-(CASE WHEN RMSAPP>RMSREJ THEN RMSAPP ELSE 0 END ))=0	THEN REQAMT-BMAPP
 Else BMAPP-CASE WHEN RMSAPP>RMSREJ THEN RMSAPP ELSE 0 END END Else REQAMT-BMAPP END END AMT FROM 
"
                ' A request left out here gets REQID 0 and is then removed by WHERE T2.REQID<>0.
                ' IN PROCESS keeps requests whose dbo.GETMAX over the three ACC sums is 0. Any
                ' value other than ALL keeps those where it is not 0, and ALL keeps every request.
                ' A Nothing Status throws on Trim and ends in the catch block.
                If oSearchRequest.Status.Trim = "IN PROCESS" Then
                    sQuery = sQuery & "(SELECT	CASE WHEN (DBO.GETMAX(ACCBOU,ACCREJ,ACCUPD)=0) THEN REQID ELSE 0 END REQID" & vbCrLf
                ElseIf oSearchRequest.Status.Trim <> "ALL" Then
                    sQuery = sQuery & "(SELECT CASE WHEN DBO.GETMAX(ACCUPD,ACCBOU,ACCREJ) = 0 THEN 0 ELSE REQID END REQID" & vbCrLf
                ElseIf oSearchRequest.Status.Trim = "ALL" Then
                    sQuery = sQuery & "(SELECT REQID" & vbCrLf
                End If
                ' Closes the pivot opened above, using the same status columns and exclusions as
                ' the bAll branch.
                sQuery = sQuery & ",REQAMT,BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ 
 FROM 
 (SELECT REQID,SUM(INITIALAMT) REQAMT,SUM(BMAPPROVED) BMAPP,SUM(RMSAPPROVED) RMSAPP,SUM(RMSREJECTED) RMSREJ 
 ,SUM(ACCUPDATED) ACCUPD,SUM(ACCBOUNCED) ACCBOU,SUM(ACCREJECTED) ACCREJ FROM (SELECT REQID 
 ,CASE WHEN STATUS =1 THEN AMT ELSE 0 END INITIALAMT,CASE WHEN STATUS =2 THEN AMT ELSE 0 END BMAPPROVED 
 ,CASE WHEN STATUS =5 THEN AMT ELSE 0 END RMSAPPROVED ,CASE WHEN STATUS =6 THEN AMT ELSE 0 END RMSREJECTED 
 ,CASE WHEN STATUS =7 THEN AMT ELSE 0 END ACCUPDATED,CASE WHEN STATUS =8 THEN AMT ELSE 0 END ACCBOUNCED 
 ,CASE WHEN STATUS =9 THEN AMT ELSE 0 END ACCREJECTED FROM Limitrequesttransaction WHERE Status  NOT IN (10,14,16)) AS T 
 GROUP BY T.REQID) AS T1 ) AS T2 WHERE T2.REQID<>0)AS FINAL INNER JOIN LIMITREQUEST LT ON LT.REQID = FINAL.REQID 
 INNER JOIN LIMITREQUESTPAYMENTDETAILS LPD ON LPD.REQID = FINAL.REQID INNER JOIN Limitrequesttransaction LRT ON LRT.REQID = FINAL.REQID 
 INNER JOIN LimitStatusMaster LSM ON LSM.StatusCode=LRT.Status 
"

                ' Same scoping as the bAll branch. It always opens the WHERE that every later
                ' condition, down to the final NOT IN, joins with AND.
                If Not IsNothing(dt) And dt.Rows.Count > 0 Then
                    If sUserBranch = "" Or sUserBranch = "0" Then
                        sQuery = sQuery & " WHERE BRANCHID IN ( SELECT DISTINCT(BRANCHID) FROM CUSTOMERMASTER WHERE CLIENTCODE IN (  SELECT entityid FROM entitymaster WHERe Lineage LIKE '%\' +  '" & SqlText(oSearchRequest.LoginID.Trim) & "' + '\%'))  " & vbCrLf

                    Else
                        sQuery = sQuery & " WHERE  BranchId = '" & SqlText(sUserBranch) & "' " & vbCrLf
                    End If

                Else
                    If sUserBranch = "" Or sUserBranch = "0" Then
                        sQuery = sQuery & " WHERE BRANCHID IN (  SELECT DISTINCT(BRANCHID) FROM CUSTOMERMASTER WHERE CLIENTCODE IN ( SELECT EM.entityid FROM entitymaster EM INNER JOIN ENTITYMASTER BO ON EM.Lineage LIKE '%\' + BO.ENTITYID + '\%' WHERE BO.BACKOFFICELOGIN LIKE '%\' + '" & SqlText(oSearchRequest.LoginID.Trim) & "' + '\%' ))  " & vbCrLf

                    Else
                        sQuery = sQuery & " WHERE  BranchId = '" & SqlText(sUserBranch) & "' " & vbCrLf
                    End If

                End If

                ' "@" in BranchID, PayMode and BankName means no filter on that field, as does an
                ' empty ProdType, CustId, ChqRefNo or Segment.
                If oSearchRequest.BranchID.Trim <> "@" Then
                    sQuery = sQuery & " AND LT.BranchID= '" & SqlText(oSearchRequest.BranchID.Trim) & "'"
                End If
                If oSearchRequest.ProdType.Trim <> "" Then
                    sQuery = sQuery & " AND LT.ProductType = '" & SqlText(oSearchRequest.ProdType.Trim) & "'"
                End If
                If oSearchRequest.PayMode.Trim <> "@" Then
                    sQuery = sQuery & " AND LPD.Paymentmode = '" & SqlText(oSearchRequest.PayMode.Trim) & "'"
                End If
                If oSearchRequest.CustId.Trim <> "" Then
                    sQuery = sQuery & " AND LT.CustomerID= '" & SqlText(oSearchRequest.CustId.Trim) & "'"
                End If
                ' Both bounds are inclusive on LPD.ReqAmt, and 0 disables a bound. With 500 and
                ' 1000, amounts from 500 to 1000 are kept, both ends included.
                If oSearchRequest.AmtGreaterThan <> 0 Then
                    sQuery = sQuery & " AND LPD.ReqAmt >= " & oSearchRequest.AmtGreaterThan
                End If
                If oSearchRequest.ChqRefNo.Trim <> "" Then
                    sQuery = sQuery & " AND LPD.ChqRefNo ='" & SqlText(oSearchRequest.ChqRefNo.Trim) & "'"
                End If
                If oSearchRequest.AmtLessThan <> 0 Then
                    sQuery = sQuery & " AND LPD.ReqAmt <= " & oSearchRequest.AmtLessThan
                End If
                If oSearchRequest.Segment.Trim <> "" Then
                    sQuery = sQuery & " AND LT.Segment='" & SqlText(oSearchRequest.Segment.Trim) & "'"
                End If
                If oSearchRequest.BankName.Trim <> "@" Then
                    sQuery = sQuery & " AND LPD.Comp_Bank_Name = '" & SqlText(oSearchRequest.BankName.Trim) & "'"
                End If

                ' UPDATED, BOUNCED and REJECTED reuse the latest-row condition. Each keeps a
                ' request only when its highest status at the latest update is 7, 8 or 9
                ' respectively, the codes the pivot sums as ACCUPDATED, ACCBOUNCED and
                ' ACCREJECTED.
                If oSearchRequest.Status.Trim = "UPDATED" Then
                    sQuery = sQuery & " AND STATUS = (" & vbCrLf
                    sQuery = sQuery & "  SELECT MAX(STATUS) FROM LIMITREQUESTTRANSACTION LROUT WITH(NOLOCK)" & vbCrLf
                    sQuery = sQuery & " WHERE LROUT.UPDATEDON = LRT.UPDATEDON AND " & vbCrLf
                    sQuery = sQuery & " UPDATEDON =(" & vbCrLf
                    sQuery = sQuery & " SELECT MAX(UPDATEDON) FROM LIMITREQUESTTRANSACTION LRIIN WITH(NOLOCK) " & vbCrLf
                    sQuery = sQuery & "WHERE LRIIN.REQID = LROUT.REQID AND STATUS NOT IN (10,14))" & vbCrLf
                    sQuery = sQuery & " AND STATUS NOT IN (10,14,17) " & vbCrLf
                    sQuery = sQuery & " AND FINAL.REQID = LROUT.REQID" & vbCrLf
                    sQuery = sQuery & " AND REQID IN ( SELECT REQID FROM  LIMITREQUESTTRANSACTION LRIIN WITH(NOLOCK) WHERE STATUS = 14)" & vbCrLf
                    sQuery = sQuery & " GROUP BY REQID HAVING MAX(STATUS) = 7 )" & vbCrLf
                ElseIf oSearchRequest.Status.Trim = "IN PROCESS" Then
                    ' IN PROCESS takes each request's latest UpdatedOn among rows other than
                    ' statuses 7, 8, 9, 10 and 16, and again requires a status-14 row. No
                    ' MAX(STATUS) step is applied here, so every transaction row sharing that
                    ' UpdatedOn is returned.
                    sQuery = sQuery & " AND LRT.UpdatedOn IN ( SELECT MAX(UpdatedOn) FROM LimitRequestTransaction LRI WHERE LRI.ReqId=LRT.ReqId AND LRI.Status NOT IN (7,8,9,10,16))" & vbCrLf & " AND LRT.REQID  IN (SELECT REQID FROM LimitRequestTransaction LI WHERE LI.Status=14) " & vbCrLf
                ElseIf oSearchRequest.Status.Trim = "BOUNCED" Then
                    sQuery = sQuery & " AND STATUS = (" & vbCrLf
                    sQuery = sQuery & "  SELECT MAX(STATUS) FROM LIMITREQUESTTRANSACTION LROUT WITH(NOLOCK)" & vbCrLf
                    sQuery = sQuery & " WHERE LROUT.UPDATEDON = LRT.UPDATEDON AND " & vbCrLf
                    sQuery = sQuery & " UPDATEDON =(" & vbCrLf
                    sQuery = sQuery & " SELECT MAX(UPDATEDON) FROM LIMITREQUESTTRANSACTION LRIIN WITH(NOLOCK) " & vbCrLf
                    sQuery = sQuery & " WHERE LRIIN.REQID = LROUT.REQID AND STATUS NOT IN (10,14))" & vbCrLf
                    sQuery = sQuery & " AND STATUS NOT IN (10,14,17) " & vbCrLf
                    sQuery = sQuery & " AND FINAL.REQID = LROUT.REQID" & vbCrLf
                    sQuery = sQuery & " AND REQID IN ( SELECT REQID FROM  LIMITREQUESTTRANSACTION LRIIN WITH(NOLOCK) WHERE STATUS = 14)" & vbCrLf
                    sQuery = sQuery & " GROUP BY REQID HAVING MAX(STATUS) = 8)" & vbCrLf
                ElseIf oSearchRequest.Status.Trim = "REJECTED" Then
                    sQuery = sQuery & " AND STATUS = (" & vbCrLf
                    sQuery = sQuery & "  SELECT MAX(STATUS) FROM LIMITREQUESTTRANSACTION LROUT WITH(NOLOCK)" & vbCrLf
                    sQuery = sQuery & " WHERE LROUT.UPDATEDON = LRT.UPDATEDON AND " & vbCrLf
                    sQuery = sQuery & " UPDATEDON =(" & vbCrLf
                    sQuery = sQuery & " SELECT MAX(UPDATEDON) FROM LIMITREQUESTTRANSACTION LRIIN WITH(NOLOCK) " & vbCrLf
                    sQuery = sQuery & " WHERE LRIIN.REQID = LROUT.REQID AND STATUS NOT IN (10,14))" & vbCrLf
                    sQuery = sQuery & " AND STATUS NOT IN (10,14,17) " & vbCrLf
                    sQuery = sQuery & " AND FINAL.REQID = LROUT.REQID" & vbCrLf
                    sQuery = sQuery & " AND REQID IN ( SELECT REQID FROM  LIMITREQUESTTRANSACTION LRIIN WITH(NOLOCK) WHERE STATUS = 14)" & vbCrLf
                    sQuery = sQuery & " GROUP BY REQID HAVING MAX(STATUS) = 9)" & vbCrLf
                ElseIf oSearchRequest.Status.Trim = "ALL" Then
                    ' ALL applies the latest-row condition without a HAVING, so a request is kept
                    ' whatever its latest status. Any Status value not named in this chain adds no
                    ' condition at this step.
                    sQuery = sQuery & " AND STATUS = (" & vbCrLf
                    sQuery = sQuery & "  SELECT MAX(STATUS) FROM LIMITREQUESTTRANSACTION LROUT WITH(NOLOCK)" & vbCrLf
                    sQuery = sQuery & " WHERE LROUT.UPDATEDON = LRT.UPDATEDON AND " & vbCrLf
                    sQuery = sQuery & " UPDATEDON =(" & vbCrLf
                    sQuery = sQuery & " SELECT MAX(UPDATEDON) FROM LIMITREQUESTTRANSACTION LRIIN WITH(NOLOCK) " & vbCrLf
                    sQuery = sQuery & " WHERE LRIIN.REQID = LROUT.REQID AND STATUS NOT IN (10,14))" & vbCrLf
                    sQuery = sQuery & " AND STATUS NOT IN (10,14,17) " & vbCrLf
                    sQuery = sQuery & " AND FINAL.REQID = LROUT.REQID" & vbCrLf
                    sQuery = sQuery & " AND REQID IN ( SELECT REQID FROM  LIMITREQUESTTRANSACTION LRIIN WITH(NOLOCK) WHERE STATUS = 14)" & vbCrLf
                    sQuery = sQuery & " GROUP BY REQID )" & vbCrLf
                End If

                ' Applies only when bDate is set. ToDate is rewritten to 23:59:59 on its own day
                ' before D2N, so a request made at any time on that day still falls inside
                ' BETWEEN. FromDate is used exactly as given.
                If oSearchRequest.bDate Then
                    sQuery = sQuery & " AND LT.ReqDateTime BETWEEN " & D2N(oSearchRequest.FromDate) & " AND " & D2N(CDate(oSearchRequest.ToDate.ToString("dd-MMM-yyyy 23:59:59")))
                End If

            End If

            ' Added on both paths. It drops every request that has any row with status 11 or 17,
            ' and it relies on each branch having already opened a WHERE.
            sQuery = sQuery & " AND LT.REQID NOT IN (SELECT REQID FROM LimitRequestTransaction WHERE Status IN (11,17))"

            ' Rows returned are classified exactly as in FetchLimitRequestACC.
            Data = ADO.GetDataTable(sQuery, LimitConnectionString)
            If Not IsNothing(Data) Then
                If Data.Rows.Count < 1 Then
                    RetValue.Msg = "No Limit Details found"
                Else
                    RetValue.bStatus = True
                    RetValue.Msg = ""
                    RetValue.oRetObject = Data
                End If
            Else
                RetValue.Msg = "Unable to get limit Details"
            End If

            Return RetValue
        Catch ex As Exception
            Call ErrorLog(ex)
            RetValue.bStatus = False
            RetValue.Msg = "Failed to Process Request"
            Return RetValue
        End Try
    End Function

    ''' <summary>
    ''' Doubles each apostrophe so a value stays inside the single-quoted literal it is joined into;
    ''' a'b becomes a''b. Nothing is returned as Nothing, which string concatenation then treats as
    ''' an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal sValue As String) As String
        If sValue Is Nothing Then Return sValue
        Return sValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns True when LimitRequestTransaction holds a status-17 row for ReqId. The UpdatedOn
    ''' subquery lists every UpdatedOn of the same request, so any such row qualifies. Requests for
    ''' which this is True are the ones FetchLimitRequestACCEXLD leaves out through its final 11/17
    ''' exclusion.
    ''' </summary>
    Public Function isVerified(ByVal ReqId As Integer) As Boolean
        Dim RetValue As Boolean = False
        Try
            ' ReqId is an Integer, so it is joined into the text unquoted.
            Dim sVerifyUnder As String = "SELECT * FROM LimitRequestTransaction LT WITH(NOLOCK) WHERE ReqId=" & ReqId & " AND UpdatedOn IN ( SELECT UpdatedOn FROM LimitRequestTransaction LI WITH(NOLOCK) WHERE LT.REQID=LI.REQID) AND Status=17 "
            Dim dtVerified As New DataTable
            Dim ADO As New clsADO
            dtVerified = ADO.GetDataTable(sVerifyUnder, LimitConnectionString)
            If Not IsNothing(dtVerified) And dtVerified.Rows.Count > 0 Then
                RetValue = True

            Else
                RetValue = False
            End If

        Catch ex As Exception
            ' Any exception is logged, and the method then returns False.
            Call ErrorLog(ex)
        End Try
        Return RetValue
    End Function


    ''' <summary>
    ''' Runs Proc_LimitDetailsDisp for the trimmed entity id. Unlike the searches above, any table
    ''' that comes back, even an empty one, gives bStatus True, so callers must check the row count
    ''' themselves. A Nothing sEntityId throws on Trim and reaches the catch.
    ''' </summary>
    Public Function FETCHLIMITDETAILSDISP(ByVal sEntityId As String) As mdlStructure.FuncResponse
        Dim oReply As New mdlStructure.FuncResponse
        Try
            oReply.bStatus = False
            Dim ADO As New clsADO
            Dim dt As New DataTable
            ADO.BuildNewSQLCommand("Proc_LimitDetailsDisp")
            ADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@EntityId", sEntityId.Trim, ParameterDirection.Input)
            dt = ADO.GetDataTableFromSP(LimitConnectionString)

            ' Only a Nothing table produces the "No limit details available" message.
            If Not IsNothing(dt) Then
                oReply.bStatus = True
                oReply.oRetObject = dt
            Else
                oReply.bStatus = False
                oReply.Msg = "No limit details available"
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
            oReply.bStatus = False
            oReply.Msg = "Error fetching limit details"
        End Try

        Return oReply
    End Function

    ''' <summary>
    ''' Passes the request to g_oClsUserLimit.GetChequeImage and returns its response unchanged. If
    ''' that call throws, the response created here is returned with bStatus False and the generic
    ''' failure message.
    ''' </summary>
    Public Function GetChequeImage(ByVal iReqID As Integer) As mdlStructure.FuncResponse

        Dim retValue As New mdlStructure.FuncResponse
        Try
            retValue = g_oClsUserLimit.GetChequeImage(iReqID)
            Return retValue
        Catch ex As Exception
            Call ErrorLog(ex)
            retValue.bStatus = False
            retValue.Msg = "Failed to Process Request"
            Return retValue
        End Try

    End Function

End Class

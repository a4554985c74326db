' Builds one dynamic SQL query for the RM search of limit requests, runs it and returns the rows
' in a FuncResponse. FetchLimitRequestRM first gets the caller's branch and checks whether the
' login is itself an EntityId. It then nests derived tables that spread Limitrequesttransaction
' amounts by status code, total them per request and derive approved and pending amounts. That
' result is joined back to the request, payment, transaction and status tables. The rows are then
' narrowed by a branch scope, the optional search filters and a final exclusion of requests that
' have a status 11 transaction.
Imports System.Data.SqlClient
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.clsHawkEyeExceptions
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.Option_Activity_Entry

Partial Public Class clsLimit


    ''' <summary>
    ''' With bAll set, a fixed query lists each request at its latest transaction of status 2, 5 or
    ''' 6. Otherwise Status, BranchID, PayMode and the other request fields add filters. A text
    ''' field of "@" or "" and an amount of 0 each mean no filter. A Nothing field reaching Trim
    ''' throws, and like any other exception it is logged and turned into a failed response.
    ''' </summary>
    Public Function FetchLimitRequestRM(ByVal oSearchRequest As xHawkEyeStructures.clsLimit.SearchLimitRequest) As FuncResponse

        Dim oResp As New FuncResponse
        Dim sBranchID As String = ""
        Try

            ' Starts False so that every path except a non-empty result reports failure.
            oResp.bStatus = False
            Dim sQuery As String
            Dim oDBEngine As New ClassLibrary.clsADO
            Dim oDataTable As DataTable = Nothing
            Dim sLoginBranchId As String

            ' A result of "" or "0" is treated as no single branch, so the scope is widened below
            ' to branches reached through entity lineage.
            sLoginBranchId = GetBranchIDFORLogin(oSearchRequest.LoginID.Trim)


            If oSearchRequest.bAll = True Then
                Dim sEntityRole As String
                Dim oRolesTable As DataTable
                ' Only the row count of this lookup is used: it picks which lineage filter
                ' applies. Single quotes are doubled here and in every concatenated text value so
                ' they stay inside the SQL literal.
                sEntityRole = "SELECT DISTINCT(EntityId) FROM EntityMaster WHERE EntityId='" & oSearchRequest.LoginID.Trim.Replace("'", "''") & "'"
                oRolesTable = New DataTable
                oRolesTable = oDBEngine.GetDataTable(sEntityRole, LimitConnectionString)

                ' FINAL turns per-request totals into display columns. BMAPP is trimmed when it
                ' exceeds REQAMT: REQAMT 500 and BMAPP 1500 with RMSAPP 0 gives 1000, and with
                ' RMSAPP 500 gives 500. ACCSTATUS names the single nonzero accounts total and is
                ' '0' when none or several are nonzero. RMSSTATUS prefers APPROVED over REJECTED.
                ' APPAMT is the largest of (BMAPP when RMSAPP is 0, else 0), RMSAPP and ACCUPD,
                ' minus the largest of RMSREJ, ACCBOU and ACCREJ. For example, REQAMT 1000, BMAPP
                ' 1000 and RMSAPP 800 give 800 - 0 = 800.
                sQuery = "SELECT LSM.StatusCode,LSM.StatusDesc,LPD.REQAMT REQAMTN,LT.REQID,FINAL.APPAMT,FINAL.AMT,* FROM( SELECT REQID, REQAMT,CASE WHEN BMAPP>REQAMT AND RMSAPP<>REQAMT THEN BMAPP-REQAMT ELSE " & vbCrLf _
                   & " CASE WHEN BMAPP>REQAMT AND RMSAPP=REQAMT THEN RMSAPP ELSE BMAPP END END BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ,BMCODE,RMCODE,RMREJCODE,ACCCODE,ACCRCODE  " & vbCrLf _
                   & ",CASE WHEN ACCUPD<>0 AND ACCBOU=0 AND ACCREJ=0 THEN 'UPDATED' ELSE CASE WHEN ACCBOU <> 0 AND ACCUPD=0 AND ACCREJ=0 THEN 'BOUNCED' ELSE " & vbCrLf _
                   & " CASE WHEN ACCREJ <> 0 AND ACCBOU=0 AND ACCUPD=0 THEN 'REJECTED' ELSE '0' END END END ACCSTATUS " & vbCrLf _
                   & ",CASE WHEN RMSAPP<>0 THEN 'APPROVED' ELSE CASE WHEN RMSREJ<>0 THEN 'REJECTED' ELSE " & vbCrLf _
                   & " CASE WHEN RMSAPP=0 AND RMSREJ=0 THEN '0' END END END RMSSTATUS " & vbCrLf _
                   & ",((CASE WHEN ((CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END)>RMSAPP " & vbCrLf _
                   & " AND (CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END) > ACCUPD) THEN " & vbCrLf _
                   & " (CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END) ELSE CASE WHEN RMSAPP >ACCUPD THEN RMSAPP ELSE ACCUPD END END )- " & vbCrLf _
                   & " (CASE WHEN (RMSREJ>ACCBOU AND RMSREJ>ACCREJ) THEN RMSREJ ELSE CASE WHEN ACCBOU >ACCREJ " & vbCrLf _
                   & " THEN ACCBOU ELSE ACCREJ END END )) APPAMT " & vbCrLf _
                   & " ,CASE WHEN DBO.GETMAX(ACCUPD,ACCBOU,ACCREJ)>0 THEN 0 Else" & vbTab & "CASE WHEN DBO.GETMAX(RMSAPP,RMSREJ,0)>0 " & vbCrLf _
                   & " THEN CASE WHEN (BMAPP-(CASE WHEN RMSAPP>RMSREJ THEN RMSAPP ELSE 0 END ))=0" & vbTab & "THEN REQAMT-BMAPP" & vbCrLf _
                   & " Else BMAPP-CASE WHEN RMSAPP>RMSREJ THEN RMSAPP ELSE 0 END END Else REQAMT-BMAPP END END AMT FROM " & vbCrLf
                ' In the bAll query T1 passes every column through, so T2's REQID <> 0 test only
                ' matters in the other path, where T1 rewrites REQID to 0 for requests it drops.
                sQuery += " (SELECT REQID " & vbCrLf _
                   & " ,REQAMT,BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ, BMCODE,RMCODE,RMREJCODE,ACCCODE,ACCRCODE " & vbCrLf _
                   & " FROM " & vbCrLf
                ' T spreads each transaction's AMT into one column per status code (1, 2, 5, 6, 7,
                ' 8, 9). B1 sums these per request and updater. GR copies the updater into the
                ' code column of each stage that updater touched. The outer GROUP BY REQID adds
                ' the stages together, with MAX keeping a non-empty updater over ''. For example,
                ' a status 1 row of 1000 by U1 plus a status 2 row of 1000 by U2 give REQAMT 1000,
                ' BMAPP 1000 and BMCODE U2.
                sQuery += " (SELECT REQID,SUM(REQAMT) REQAMT,SUM(BMAPP) BMAPP,SUM(RMSAPP) RMSAPP,SUM(RMSREJ) RMSREJ,SUM(ACCUPD) ACCUPD," & vbCrLf _
                   & " SUM(ACCBOU) ACCBOU,SUM(ACCREJ) ACCREJ " & vbCrLf _
                   & " ,MAX(BMCODE) BMCODE,MAX(RMCODE) RMCODE,MAX(RMREJCODE) RMREJCODE,MAX(ACCCODE) ACCCODE," & vbCrLf _
                   & " MAX(ACCRCODE) ACCRCODE,MAX(UpdatedBy) UpdatedBy " & vbCrLf _
                   & " FROM( SELECT REQID,REQAMT,BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ,UpdatedBy " & vbCrLf _
                   & " ,CASE WHEN BMAPP <> 0 THEN UpdatedBy ELSE '' END BMCODE " & vbCrLf _
                   & " ,CASE WHEN RMSAPP <> 0 THEN UpdatedBy ELSE '' END RMCODE " & vbCrLf _
                   & " ,CASE WHEN RMSREJ <> 0 THEN UpdatedBy ELSE '' END RMREJCODE " & vbCrLf _
                   & " ,CASE WHEN ACCUPD <> 0 THEN UpdatedBy ELSE '' END ACCCODE " & vbCrLf _
                   & " ,CASE WHEN ACCREJ <> 0 THEN UpdatedBy ELSE '' END ACCRCODE " & vbCrLf _
                   & " FROM(SELECT REQID,UpdatedBy,SUM(INITIALAMT) REQAMT,SUM(BMAPPROVED) BMAPP,SUM(RMSAPPROVED) RMSAPP," & vbCrLf _
                   & " SUM(RMSREJECTED) RMSREJ " & vbCrLf _
                   & " ,SUM(ACCUPDATED) ACCUPD,SUM(ACCBOUNCED) ACCBOU,SUM(ACCREJECTED) ACCREJ FROM (SELECT REQID,UpdatedBy " & vbCrLf _
                   & " ,CASE WHEN STATUS =1 THEN AMT ELSE 0 END INITIALAMT,CASE WHEN STATUS =2 THEN AMT ELSE 0 END BMAPPROVED " & vbCrLf _
                   & " ,CASE WHEN STATUS =5 THEN AMT ELSE 0 END RMSAPPROVED ,CASE WHEN STATUS =6 THEN AMT ELSE 0 END RMSREJECTED " & vbCrLf _
                   & " ,CASE WHEN STATUS =7 THEN AMT ELSE 0 END ACCUPDATED,CASE WHEN STATUS =8 THEN AMT ELSE 0 END ACCBOUNCED " & vbCrLf _
                   & " ,CASE WHEN STATUS =9 THEN AMT ELSE 0 END ACCREJECTED FROM Limitrequesttransaction  WITH(NOLOCK) ) AS T " & vbCrLf _
                   & " GROUP BY T.REQID,T.UpdatedBy) AS B1) AS GR GROUP BY REQID)AS T1 ) AS T2 WHERE T2.REQID <> 0 ) AS FINAL " & vbCrLf _
                   & " INNER JOIN LIMITREQUEST LT  WITH(NOLOCK) ON LT.REQID = FINAL.REQID " & vbCrLf _
                   & " INNER JOIN LIMITREQUESTPAYMENTDETAILS LPD  WITH(NOLOCK) ON LPD.REQID = FINAL.REQID " & vbCrLf _
                   & " INNER JOIN Limitrequesttransaction LRT  WITH(NOLOCK) ON LRT.REQID = FINAL.REQID " & vbCrLf _
                   & " INNER JOIN LimitStatusMaster LSM  WITH(NOLOCK) ON LSM.StatusCode=LRT.Status"


                ' FINAL is joined to every transaction row of the request, so each request appears
                ' once per transaction. The latest-UpdatedOn condition in each scope below keeps
                ' only the latest row or rows. When the login is an EntityId, the scope is its own
                ' branch or the branches of customers whose entity lineage contains the login as a
                ' whole backslash-delimited segment.
                If Not IsNothing(oRolesTable) And oRolesTable.Rows.Count > 0 Then
                    If sLoginBranchId = "" Or sLoginBranchId = "0" Then
                        sQuery += " WHERE BRANCHID IN ( SELECT DISTINCT(BRANCHID) FROM CUSTOMERMASTER  WITH(NOLOCK) WHERE CLIENTCODE IN ( " & vbCrLf _
                          & " SELECT entityid FROM entitymaster  WITH(NOLOCK) WHERe Lineage LIKE '%\' +  '" & oSearchRequest.LoginID.Trim.Replace("'", "''") & "' + '\%')) " & vbCrLf _
                          & " AND UpdatedOn IN (SELECT MAX(UpdatedON) FROM LimitRequestTransaction LI  WITH(NOLOCK) WHERE LRT.REQID=LI.REQID)" & vbCrLf
                    Else
                        sQuery += " WHERE  BranchId = '" & sLoginBranchId.Replace("'", "''") & "'" & vbCrLf _
                          & " AND UpdatedOn IN (SELECT MAX(UpdatedON) FROM LimitRequestTransaction LI  WITH(NOLOCK) WHERE LRT.REQID=LI.REQID) " & vbCrLf
                    End If
                Else
                    If sLoginBranchId = "" Or sLoginBranchId = "0" Then
                        ' Every entity whose BACKOFFICELOGIN matches is joined, so the lineage of
                        ' each of them is searched. If none matches, no rows match.
                        sQuery += " WHERE BRANCHID IN (  SELECT DISTINCT(BRANCHID) FROM CUSTOMERMASTER  WITH(NOLOCK) WHERE CLIENTCODE IN (" & vbCrLf _
                          & " SELECT EM.entityid FROM entitymaster EM  WITH(NOLOCK) INNER JOIN " & vbCrLf _
                          & " ENTITYMASTER BO  WITH(NOLOCK) ON EM.Lineage LIKE '%\' + BO.ENTITYID + '\%' " & vbCrLf _
                          & " WHERE BO.BACKOFFICELOGIN LIKE '%\' + '" & oSearchRequest.LoginID.Trim.Replace("'", "''") & "' + '\%' ))  " & vbCrLf _
                          & " AND UpdatedOn IN (SELECT MAX(UpdatedON) FROM LimitRequestTransaction LI  WITH(NOLOCK) WHERE LRT.REQID=LI.REQID) " & vbCrLf
                    Else
                        sQuery += " WHERE  BranchId = '" & sLoginBranchId.Replace("'", "''") & "'" & vbCrLf _
                          & " AND UpdatedOn IN (SELECT MAX(UpdatedON) FROM LimitRequestTransaction LI  WITH(NOLOCK) WHERE LRT.REQID=LI.REQID) " & vbCrLf
                    End If
                End If
                ' Follows whichever WHERE was built above, so the bAll list holds only rows whose
                ' latest status is 2, 5 or 6.
                sQuery += "AND STATUS IN (2,5,6)" & vbCrLf

            Else
                Dim sEntityRole As String
                Dim oRolesTable As DataTable
                ' This is the same entity lookup as the bAll path, used again to choose the
                ' lineage filter.
                sEntityRole = "SELECT DISTINCT(EntityId) FROM EntityMaster  WITH(NOLOCK) WHERE EntityId='" & oSearchRequest.LoginID.Trim.Replace("'", "''") & "'"
                oRolesTable = New DataTable
                oRolesTable = oDBEngine.GetDataTable(sEntityRole, LimitConnectionString)

                ' This is the same FINAL projection as the bAll query. AMT reads the inner BMAPP,
                ' not FINAL's adjusted alias. AMT is 0 once DBO.GETMAX over the accounts totals
                ' exceeds 0. After an RMS amount it is BMAPP minus RMSAPP (when RMSAPP beats
                ' RMSREJ), and when that difference is 0 it falls back to REQAMT - BMAPP.
                ' Otherwise it is REQAMT - BMAPP.
                sQuery = "SELECT LSM.StatusCode,LSM.StatusDesc,LPD.REQAMT REQAMTN,LT.REQID,FINAL.APPAMT,FINAL.AMT,* FROM( SELECT REQID, REQAMT,CASE WHEN BMAPP>REQAMT AND RMSAPP<>REQAMT THEN BMAPP-REQAMT ELSE " & vbCrLf _
                   & " CASE WHEN BMAPP>REQAMT AND RMSAPP=REQAMT THEN RMSAPP ELSE BMAPP END END BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ,BMCODE,RMCODE,RMREJCODE,ACCCODE,ACCRCODE  " & vbCrLf _
                   & ",CASE WHEN ACCUPD<>0 AND ACCBOU=0 AND ACCREJ=0 THEN 'UPDATED' ELSE CASE WHEN ACCBOU <> 0 AND ACCUPD=0 AND ACCREJ=0 THEN 'BOUNCED' ELSE " & vbCrLf _
                   & " CASE WHEN ACCREJ <> 0 AND ACCBOU=0 AND ACCUPD=0 THEN 'REJECTED' ELSE '0' END END END ACCSTATUS " & vbCrLf _
                   & ",CASE WHEN RMSAPP<>0 THEN 'APPROVED' ELSE CASE WHEN RMSREJ<>0 THEN 'REJECTED' ELSE " & vbCrLf _
                   & " CASE WHEN RMSAPP=0 AND RMSREJ=0 THEN '0' END END END RMSSTATUS " & vbCrLf _
                   & ",((CASE WHEN ((CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END)>RMSAPP " & vbCrLf _
                   & " AND (CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END) > ACCUPD) THEN " & vbCrLf _
                   & " (CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END) ELSE CASE WHEN RMSAPP >ACCUPD THEN RMSAPP ELSE ACCUPD END END )- " & vbCrLf _
                   & " (CASE WHEN (RMSREJ>ACCBOU AND RMSREJ>ACCREJ) THEN RMSREJ ELSE CASE WHEN ACCBOU >ACCREJ THEN ACCBOU " & vbCrLf _
                   & " ELSE ACCREJ END END )) APPAMT " & vbCrLf _
                   & " ,CASE WHEN DBO.GETMAX(ACCUPD,ACCBOU,ACCREJ)>0 THEN 0 Else" & vbTab & "CASE WHEN DBO.GETMAX(RMSAPP,RMSREJ,0)>0 " & vbCrLf _
                   & " THEN CASE WHEN (BMAPP-(CASE WHEN RMSAPP>RMSREJ THEN RMSAPP ELSE 0 END ))=0" & vbTab & "THEN REQAMT-BMAPP" & vbCrLf _
                   & " Else BMAPP-CASE WHEN RMSAPP>RMSREJ THEN RMSAPP ELSE 0 END END Else REQAMT-BMAPP END END AMT FROM " & vbCrLf

                ' BFlg and BRej pick exactly one opening for T1. APPROVED or RMSSTATUS, and
                ' REJECTED, get a plain SELECT * that keeps every request. Any other status,
                ' including "@", gets the CASE filter below. Each opening supplies the '(' closed
                ' by ') AS T1', so dropping one unbalances the SQL.
                Dim BFlg As Boolean = True
                If (oSearchRequest.Status.Trim <> "@") Then
                    If (oSearchRequest.Status.Trim = "APPROVED" OrElse oSearchRequest.Status.Trim = "RMSSTATUS") Then
                        sQuery += " (SELECT * FROM "
                        BFlg = False
                    End If
                End If
                Dim BRej As Boolean = False
                If (oSearchRequest.Status.Trim <> "@") Then
                    If (oSearchRequest.Status.Trim = "REJECTED") Then
                        sQuery += " (SELECT * FROM "
                        BRej = True
                    End If
                End If
                ' Keeps REQID when ACCBOU and ACCREJ are both nonzero with
                ' DBO.GETMAX(RMSAPP,RMSREJ,0) = 0. It also keeps it when BMAPP is nonzero while
                ' RMSAPP, RMSREJ, ACCBOU and ACCREJ are 0. Finally it keeps it when BMAPP and
                ' RMSAPP are both positive and either BMAPP <= REQAMT or RMSAPP <> REQAMT. In
                ' every other case REQID becomes 0 and T2 drops the request. For example, a
                ' request with only REQAMT 1000 and BMAPP 0 matches no case and is excluded.
                If BFlg = True And BRej = False Then
                    sQuery += " (SELECT" & vbTab & "CASE WHEN (DBO.GETMAX(RMSAPP,RMSREJ,0)=0) AND ACCBOU <>0 AND ACCREJ <> 0 THEN " & vbCrLf _
                            & " REQID ELSE CASE WHEN BMAPP<>0 AND RMSAPP=0 AND RMSREJ=0 AND ACCBOU=0 AND ACCREJ=0 THEN " & vbCrLf _
                            & " REQID ELSE CASE WHEN BMAPP>0 AND RMSAPP >0 AND BMAPP<=REQAMT THEN REQID ELSE CASE WHEN " & vbCrLf _
                            & " BMAPP>0 AND RMSAPP >0 AND BMAPP>REQAMT AND RMSAPP<>REQAMT THEN REQID ELSE 0 END END END END REQID,REQAMT,BMAPP" & vbCrLf _
                            & ",RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ, BMCODE,RMCODE," & vbCrLf _
                            & " RMREJCODE,ACCCODE,ACCRCODE " & vbCrLf _
                            & " FROM " & vbCrLf
                End If
                ' This is the same per-status roll-up and join chain as the bAll query.
                sQuery += " (SELECT REQID,SUM(REQAMT) REQAMT,SUM(BMAPP) BMAPP,SUM(RMSAPP) RMSAPP,SUM(RMSREJ) RMSREJ," & vbCrLf _
                       & " SUM(ACCUPD) ACCUPD,SUM(ACCBOU) ACCBOU,SUM(ACCREJ) ACCREJ " & vbCrLf _
                       & " ,MAX(BMCODE) BMCODE,MAX(RMCODE) RMCODE,MAX(RMREJCODE) RMREJCODE,MAX(ACCCODE) ACCCODE," & vbCrLf _
                       & " MAX(ACCRCODE) ACCRCODE,MAX(UpdatedBy) UpdatedBy " & vbCrLf _
                       & " FROM( SELECT REQID,REQAMT,BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ,UpdatedBy " & vbCrLf _
                       & " ,CASE WHEN BMAPP <> 0 THEN UpdatedBy ELSE '' END BMCODE " & vbCrLf _
                       & " ,CASE WHEN RMSAPP <> 0 THEN UpdatedBy ELSE '' END RMCODE " & vbCrLf _
                       & " ,CASE WHEN RMSREJ <> 0 THEN UpdatedBy ELSE '' END RMREJCODE " & vbCrLf _
                       & " ,CASE WHEN ACCUPD <> 0 THEN UpdatedBy ELSE '' END ACCCODE " & vbCrLf _
                       & " ,CASE WHEN ACCREJ <> 0 THEN UpdatedBy ELSE '' END ACCRCODE " & vbCrLf _
                       & " FROM(SELECT REQID,UpdatedBy,SUM(INITIALAMT) REQAMT,SUM(BMAPPROVED) BMAPP,SUM(RMSAPPROVED) RMSAPP," & vbCrLf _
                       & " SUM(RMSREJECTED) RMSREJ " & vbCrLf _
                       & " ,SUM(ACCUPDATED) ACCUPD,SUM(ACCBOUNCED) ACCBOU,SUM(ACCREJECTED) ACCREJ FROM (SELECT REQID,UpdatedBy " & vbCrLf _
                       & " ,CASE WHEN STATUS =1 THEN AMT ELSE 0 END INITIALAMT,CASE WHEN STATUS =2 THEN AMT ELSE 0 END BMAPPROVED " & vbCrLf _
                       & " ,CASE WHEN STATUS =5 THEN AMT ELSE 0 END RMSAPPROVED ,CASE WHEN STATUS =6 THEN AMT ELSE 0 END RMSREJECTED " & vbCrLf _
                       & " ,CASE WHEN STATUS =7 THEN AMT ELSE 0 END ACCUPDATED,CASE WHEN STATUS =8 THEN AMT ELSE 0 END ACCBOUNCED " & vbCrLf _
                       & " ,CASE WHEN STATUS =9 THEN AMT ELSE 0 END ACCREJECTED FROM Limitrequesttransaction ) AS T GROUP BY REQID,T.UpdatedBy) " & vbCrLf _
                       & " AS B1) AS GR GROUP BY ReqId" & vbCrLf _
                       & " ) AS T1 )AS T2 WHERE T2.REQID <> 0 ) AS FINAL INNER JOIN LIMITREQUEST LT  WITH(NOLOCK) ON LT.REQID = FINAL.REQID " & vbCrLf _
                       & " INNER JOIN LIMITREQUESTPAYMENTDETAILS LPD  WITH(NOLOCK) ON LPD.REQID = FINAL.REQID " & vbCrLf _
                       & " INNER JOIN Limitrequesttransaction LRT  WITH(NOLOCK) ON LRT.REQID = FINAL.REQID " & vbCrLf _
                       & " INNER JOIN LimitStatusMaster LSM  WITH(NOLOCK) ON LSM.StatusCode=LRT.Status " & vbCrLf


                ' The scope rules match the bAll path, but there is no latest-UpdatedOn condition.
                ' A request therefore repeats once per transaction row unless a Status clause
                ' below narrows the rows.
                If Not IsNothing(oRolesTable) And oRolesTable.Rows.Count > 0 Then
                    If sLoginBranchId = "" Or sLoginBranchId = "0" Then
                        sQuery += " WHERE BRANCHID IN ( SELECT DISTINCT(BRANCHID) FROM CUSTOMERMASTER  WITH(NOLOCK) " _
                        & "WHERE CLIENTCODE IN (  SELECT entityid FROM entitymaster WHERe Lineage LIKE '%\' +  '" & oSearchRequest.LoginID.Trim.Replace("'", "''") & "' + '\%')) "
                    Else
                        sQuery += " WHERE  BranchId = '" & sLoginBranchId.Replace("'", "''") & "'"
                    End If
                Else
                    If sLoginBranchId = "" Or sLoginBranchId = "0" Then
                        sQuery += " WHERE BRANCHID IN (  SELECT DISTINCT(BRANCHID) FROM CUSTOMERMASTER  WITH(NOLOCK) " _
                            & "WHERE CLIENTCODE IN ( SELECT EM.entityid FROM entitymaster EM  WITH(NOLOCK) INNER JOIN " _
                            & " ENTITYMASTER BO  WITH(NOLOCK) ON EM.Lineage LIKE '%\' + BO.ENTITYID + '\%' " _
                            & " WHERE BO.BACKOFFICELOGIN LIKE '%\' + '" & oSearchRequest.LoginID.Trim.Replace("'", "''") & "' + '\%' )) "
                    Else
                        sQuery += " WHERE  BranchId = '" & sLoginBranchId.Replace("'", "''") & "'"
                    End If
                End If

                ' Each optional filter is ANDed onto the WHERE built above. "@" marks an unset
                ' choice field and "" an unset typed field.
                If oSearchRequest.BranchID.Trim <> "@" Then
                    sQuery = sQuery & " AND LT.BranchID= '" & oSearchRequest.BranchID.Trim.Replace("'", "''") & "'"
                End If
                If oSearchRequest.ProdType.Trim <> "" Then
                    sQuery = sQuery & " AND LT.ProductType = '" & oSearchRequest.ProdType.Trim.Replace("'", "''") & "'"
                End If
                If oSearchRequest.PayMode.Trim <> "@" Then
                    sQuery = sQuery & " AND LPD.Paymentmode = '" & oSearchRequest.PayMode.Trim.Replace("'", "''") & "'"
                End If
                If oSearchRequest.CustId.Trim <> "" Then
                    sQuery = sQuery & " AND LT.CustomerID= '" & oSearchRequest.CustId.Trim.Replace("'", "''") & "'"
                End If
                ' A bound of 0 means no bound, so a bound of exactly 0 cannot be asked for. Both
                ' bounds are inclusive: 1000 and 5000 keep ReqAmt from 1000 through 5000.
                If oSearchRequest.AmtGreaterThan <> 0 Then
                    sQuery = sQuery & " AND LPD.ReqAmt >= " & oSearchRequest.AmtGreaterThan
                End If
                If oSearchRequest.AmtLessThan <> 0 Then
                    sQuery = sQuery & " AND LPD.ReqAmt <= " & oSearchRequest.AmtLessThan
                End If
                If oSearchRequest.ChqRefNo.Trim <> "" Then
                    sQuery = sQuery & " AND LPD.ChqRefNo ='" & oSearchRequest.ChqRefNo.Trim.Replace("'", "''") & "'"
                End If
                If oSearchRequest.Segment.Trim <> "" Then
                    sQuery = sQuery & " AND LT.Segment='" & oSearchRequest.Segment.Trim.Replace("'", "''") & "'"
                End If
                If oSearchRequest.BankName.Trim <> "@" Then
                    sQuery = sQuery & " AND LPD.Comp_Bank_Name = '" & oSearchRequest.BankName.Trim.Replace("'", "''") & "'"
                End If

                ' RMSSTATUS and unmatched values add no clause here. Under IN PROCESS, AND binds
                ' tighter than OR, so a row qualifies when it is the latest non-7/8/9 transaction
                ' with status 2, or when iReRequested = 1. The outer parentheses stop that OR from
                ' escaping the AND chain.
                If oSearchRequest.Status.Trim <> "@" Then
                    If oSearchRequest.Status.Trim = "IN PROCESS" Then
                        sQuery += "AND  (LRT.UpdatedOn IN (SELECT MAX(UPDATEDON) FROM LimitRequestTransaction LRI  WITH(NOLOCK) WHERE LRT.ReqId=LRI.ReqId AND Status NOT IN (7,8,9)) AND Status=2  OR iReRequested=1)" & vbCrLf
                    ElseIf oSearchRequest.Status.Trim = "APPROVED" Then
                        ' A row qualifies only as its request's latest status 5 transaction with
                        ' iReRequested 0.
                        sQuery += " AND LRT.UPDATEDON IN (SELECT MAX(UPDATEDON) FROM LimitRequestTransaction LI  WITH(NOLOCK) WHERE LI.REQID=LRT.REQID AND LI.Status=5 AND iReRequested=0)" & vbCrLf
                    ElseIf oSearchRequest.Status.Trim = "REJECTED" Then
                        ' A row qualifies as the latest status 6 transaction with iReRequested 0,
                        ' provided no status 5 transaction of the same request is dated after it.
                        sQuery += " AND LRT.UPDATEDON IN (SELECT MAX(UPDATEDON) FROM LimitRequestTransaction LI  WITH(NOLOCK) WHERE LI.REQID=LRT.REQID AND LI.Status=6  AND REQID NOT IN " & vbCrLf _
                            & " (SELECT REQID FROM LimitRequestTransaction LT1 WHERE LT1.REQID=LRT.REQID AND STATUS=5 AND LT1.UpdatedOn>LRT.UpdatedOn) AND iReRequested=0)" & vbCrLf
                    End If
                End If

                ' ToDate is reformatted with 23:59:59 and parsed back by CDate, so BETWEEN takes
                ' in the whole last day. FromDate is used as given.
                If oSearchRequest.bDate Then
                    sQuery = sQuery & " AND LT.ReqDateTime BETWEEN " & D2N(oSearchRequest.FromDate) & " AND " & D2N(CDate(oSearchRequest.ToDate.ToString("dd-MMM-yyyy 23:59:59")))
                End If

            End If

            ' Both paths always build a WHERE, so this AND is valid. It drops every request that
            ' has any status 11 transaction.
            sQuery += " AND LT.REQID NOT IN (SELECT REQID FROM LimitRequestTransaction  WITH(NOLOCK) WHERE Status=11) "

            oDataTable = oDBEngine.GetDataTable(sQuery, LimitConnectionString)

            ' Rows give success with the table in oRetObject. An empty table gives "No Limit
            ' Details found" and a Nothing result gives "No Details", both with bStatus still
            ' False.
            If Not IsNothing(oDataTable) Then
                If oDataTable.Rows.Count >= 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = oDataTable
                Else
                    oResp.Msg = "No Limit Details found"
                End If
            Else
                oResp.Msg = "No Details"
            End If

            Return oResp
        Catch ex As Exception
            ' The exception is not rethrown. Callers see only bStatus False and the message, and
            ' oRetObject is left unset.
            ErrorLog(ex)
            oResp.bStatus = False
            oResp.Msg = "Failed to Process Request"
            Return oResp
        End Try


    End Function


End Class

' Builds and runs one large SQL query that lists limit requests, each with derived amounts and
' status labels, for the branches a login may see. The query sums each request's
' LimitRequestTransaction amounts by status code into per-request totals. It joins those totals
' back to the request, payment-detail, transaction and status-master tables, then groups the rows
' into one per request detail. Either the bAll path or the filtered path supplies the WHERE
' clause. Both paths share the closing clauses and the execution, and the result comes back as a
' FuncResponse holding a DataTable.
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.clsLimit
Imports System.Data.SqlClient
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.clsMIS
Partial Public Class clsLimit

#Region "FetchLimitRequest"


#Region "FetchLimitRequestACCOLD"
    ''' <summary>
    ''' Returns bStatus True with the DataTable in oRetObject only when the query yields at least
    ''' one row. Otherwise bStatus stays False and Msg explains why. The query text is built by
    ''' appending fragments in a fixed order, so any clause added must keep the parentheses that
    ''' later fragments close.
    ''' </summary>
    Public Function FetchLimitRequestACCOLD(ByVal oSearchRequest As SearchLimitRequest) As FuncResponse
        Dim oFuncResponse As New FuncResponse
        Dim StrBuilder As String = ""
        Dim qry As String
        Try
            ' Starts as failure so that every early exit and the empty-result paths report False
            ' unless the success branch below sets it.
            oFuncResponse.bStatus = False
            Dim oClientDB As New ClassLibrary.clsADO
            Dim oDT As DataTable = Nothing

            ' A branch value of "" or "0" makes the WHERE clause fall back to the login hierarchy
            ' below; any other value restricts the query to that single BranchId.
            Dim strBranch As String = GetBranchIDFORLogin(oSearchRequest.LoginID.Trim)
            ' With bAll set, only the visibility clause and the generic latest-status clause are
            ' applied. The per-field criteria, the status-specific clauses and the date range
            ' apply only on the Else path.
            If oSearchRequest.bAll = True Then

                ' Checks whether the login is itself an EntityMaster entity; the row count decides
                ' which of two hierarchy subqueries is used when no fixed branch applies.
                Dim cqry As String = "SELECT DISTINCT(EntityId) FROM EntityMaster WHERE EntityId='" & oSearchRequest.LoginID.Trim().Replace("'", "''") & "'"

                Dim dt As New DataTable
                dt = oClientDB.GetDataTable(cqry, LimitConnectionString)

                ' The outermost SELECT takes MAX(statuscode) over rows that share every other
                ' column, and relabels the 'ACC VERIFIED' description as 'IN PROCESS' for display.
                qry = "SELECT max(statuscode) STATUSCODE " & vbCrLf
                qry += ",CASE WHEN StatusDesc='ACC VERIFIED' THEN 'IN PROCESS' ELSE StatusDesc END StatusDesc,REQAMTN,APPAMT,AMT,REQID ,REQDATETIME  " & vbCrLf
                qry += ",CUSTOMERID,BRANCHID,CLIENTNAME,SEGMENT,PRODUCTTYPE,DEPOSITDATE,CHQREFNO,MICRNO,Comp_Bank_ACNo   " & vbCrLf
                qry += ",Client_Bank_Name,PaymentMode,Remarks,updatedon,isnewac,updatedby,BMAPP,RMSAPP,ACCSTATUS,RMSSTATUS   " & vbCrLf
                qry += ",ClientBankAccNo,Comp_Bank_Name  " & vbCrLf
                qry += " FROM (   " & vbCrLf
                qry += "SELECT LSM.StatusCode,LSM.StatusDesc,LPD.REQAMT REQAMTN,FINAL.APPAMT,FINAL.AMT,LT.REQID ,REQDATETIME " & vbCrLf
                qry += ",CUSTOMERID,BRANCHID,CLIENTNAME,SEGMENT,PRODUCTTYPE,DEPOSITDATE,CHQREFNO,MICRNO,Comp_Bank_ACNo " & vbCrLf
                qry += ",Client_Bank_Name,PaymentMode,Remarks,updatedon,isnewac,updatedby,BMAPP,RMSAPP,ACCSTATUS,RMSSTATUS " & vbCrLf
                qry += ",ClientBankAccNo,Comp_Bank_Name FROM(" & vbCrLf
                ' FINAL turns the per-request status sums (REQAMT, BMAPP, RMSAPP, RMSREJ, ACCUPD,
                ' ACCBOU, ACCREJ) into the ACCSTATUS, RMSSTATUS, APPAMT and AMT columns.
                qry += " SELECT REQID, REQAMT,BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ " & vbCrLf
                ' ACCSTATUS gets a label only when exactly one of ACCUPD, ACCBOU or ACCREJ is
                ' nonzero. If none is nonzero, or more than one is, it is '0'.
                qry += ",CASE WHEN ACCUPD<>0 AND ACCBOU=0 AND ACCREJ=0 THEN 'UPDATED' ELSE " & _
                       "CASE WHEN ACCBOU <> 0 AND ACCREJ=0 AND ACCUPD=0 THEN 'BOUNCED' ELSE " & _
                       "CASE WHEN ACCREJ <> 0 AND ACCBOU=0 AND ACCUPD=0 " & vbCrLf
                qry += " THEN 'REJECTED' ELSE '0' END END END ACCSTATUS " & vbCrLf
                ' RMSSTATUS gives RMSAPP priority: a request with both RMSAPP and RMSREJ nonzero
                ' is 'APPROVED'.
                qry += ",CASE WHEN RMSAPP<>0 THEN 'APPROVED' ELSE CASE WHEN RMSREJ<>0 THEN 'REJECTED' ELSE " & vbCrLf
                qry += " CASE WHEN RMSAPP=0 AND RMSREJ=0 THEN '0' END END END RMSSTATUS " & vbCrLf
                ' APPAMT is the largest of (BMAPP, or 0 once RMSAPP>0), RMSAPP and ACCUPD, minus
                ' the largest of RMSREJ, ACCBOU and ACCREJ. Example: BMAPP=5000 with everything
                ' else 0 gives 5000-0=5000. RMSAPP=4000, BMAPP=5000 and ACCUPD=0 gives
                ' max(0,4000,0)-0=4000.
                qry += ",((CASE WHEN ((CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END)>RMSAPP " & vbCrLf
                qry += " AND (CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END) > ACCUPD) THEN " & vbCrLf
                qry += " (CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END) ELSE CASE WHEN RMSAPP >ACCUPD THEN RMSAPP ELSE ACCUPD END END )- " & vbCrLf
                qry += " (CASE WHEN (RMSREJ>ACCBOU AND RMSREJ>ACCREJ) THEN RMSREJ ELSE CASE WHEN ACCBOU >ACCREJ THEN ACCBOU ELSE ACCREJ END END )) APPAMT " & vbCrLf
                ' AMT is 0 once DBO.GETMAX of the three account sums is positive. When only the
                ' RMSAPP/RMSREJ pair is positive, it is BMAPP less RMSAPP (RMSAPP counts only if
                ' it exceeds RMSREJ), falling back to REQAMT-BMAPP when that difference is 0.
                ' Otherwise it is REQAMT-BMAPP.
                qry += " ,CASE WHEN DBO.GETMAX(ACCUPD,ACCBOU,ACCREJ)>0 THEN 0 Else	CASE WHEN DBO.GETMAX(RMSAPP,RMSREJ,0)>0 " & vbCrLf
                qry += " THEN CASE WHEN (BMAPP-(CASE WHEN RMSAPP>RMSREJ THEN RMSAPP ELSE 0 END ))=0	THEN REQAMT-BMAPP" & vbCrLf
                qry += " Else BMAPP-CASE WHEN RMSAPP>RMSREJ THEN RMSAPP ELSE 0 END END Else REQAMT-BMAPP END END AMT FROM " & vbCrLf

                ' The status choice is first applied by zeroing REQID, which the T2.REQID<>0 test
                ' then drops. "IN PROCESS" keeps only requests whose account sums give DBO.GETMAX
                ' of 0. Any other value except "ALL" keeps only requests where it is nonzero.
                ' "ALL" keeps every request.
                If oSearchRequest.Status.Trim = "IN PROCESS" Then
                    qry += "(SELECT	CASE WHEN (DBO.GETMAX(ACCBOU,ACCREJ,ACCUPD)=0) THEN REQID ELSE 0 END REQID" & vbCrLf
                Else
                    If oSearchRequest.Status.Trim <> "ALL" Then
                        qry += "(SELECT CASE WHEN DBO.GETMAX(ACCUPD,ACCBOU,ACCREJ) = 0 THEN 0 ELSE REQID END REQID" & vbCrLf
                    ElseIf oSearchRequest.Status.Trim = "ALL" Then
                        qry += "(SELECT REQID" & vbCrLf
                    End If
                End If
                qry += ",REQAMT,BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ " & vbCrLf
                qry += " FROM " & vbCrLf
                ' One row per REQID: each amount lands in exactly one column by its status code,
                ' so the SUMs are per-status totals. Codes without a column, such as 3 or 4,
                ' contribute nothing.
                qry += " (SELECT REQID,SUM(INITIALAMT) REQAMT,SUM(BMAPPROVED) BMAPP,SUM(RMSAPPROVED) RMSAPP,SUM(RMSREJECTED) RMSREJ " & vbCrLf
                qry += " ,SUM(ACCUPDATED) ACCUPD,SUM(ACCBOUNCED) ACCBOU,SUM(ACCREJECTED) ACCREJ FROM (SELECT REQID " & vbCrLf
                qry += " ,CASE WHEN STATUS =1 THEN AMT ELSE 0 END INITIALAMT,CASE WHEN STATUS =2 THEN AMT ELSE 0 END BMAPPROVED " & vbCrLf
                qry += " ,CASE WHEN STATUS =5 THEN AMT ELSE 0 END RMSAPPROVED ,CASE WHEN STATUS =6 THEN AMT ELSE 0 END RMSREJECTED " & vbCrLf
                qry += " ,CASE WHEN STATUS =7 THEN AMT ELSE 0 END ACCUPDATED,CASE WHEN STATUS =8 THEN AMT ELSE 0 END ACCBOUNCED " & vbCrLf
                ' Transactions with status 10, 14 or 16 are left out of every total.
                qry += " ,CASE WHEN STATUS =9 THEN AMT ELSE 0 END ACCREJECTED FROM Limitrequesttransaction WHERE Status"
                qry += "  NOT IN (10,14,16)) AS T " & vbCrLf
                ' FINAL has one row per request, but the join to Limitrequesttransaction gives one
                ' row per transaction of that request. The clauses that follow narrow these down
                ' to the transaction wanted.
                qry += " GROUP BY T.REQID) AS T1 ) AS T2 WHERE T2.REQID<>0)AS FINAL INNER JOIN LIMITREQUEST LT ON LT.REQID = FINAL.REQID " & vbCrLf
                qry += " INNER JOIN LIMITREQUESTPAYMENTDETAILS LPD ON LPD.REQID = FINAL.REQID INNER JOIN Limitrequesttransaction LRT ON LRT.REQID = FINAL.REQID " & vbCrLf
                qry += " INNER JOIN LimitStatusMaster LSM ON LSM.StatusCode=LRT.Status " & vbCrLf
                ' Chooses the visibility clause: the entity-lineage form when the login is an
                ' entity, the back-office form otherwise. Each of these is replaced by a fixed
                ' BranchId when strBranch names a branch.
                If Not IsNothing(dt) And dt.Rows.Count > 0 Then
                    If strBranch = "" Or strBranch = "0" Then
                        ' Wrapping the login in backslashes and % makes it match only as a whole
                        ' backslash-delimited segment of Lineage, so a login that is a prefix of
                        ' another entity id does not match it. Quotes are doubled so the value
                        ' stays inside the SQL literal.
                        qry += " WHERE BRANCHID IN ( SELECT DISTINCT(BRANCHID) FROM CUSTOMERMASTER WHERE CLIENTCODE IN " & _
                                "(  SELECT entityid FROM entitymaster WHERe Lineage LIKE '%\' +  '" + oSearchRequest.LoginID.Trim().Replace("'", "''") + "' + '\%'))  " & vbCrLf
                        ' Drops the transaction row whose UpdatedOn equals the request's latest
                        ' UpdatedOn when that request's highest status is 14. The fixed-branch
                        ' form below does the same for 14 or 16.
                        qry += " AND LRT.UpdatedOn NOT IN (SELECT MAX(UpdatedOn) FROM LimitRequestTransaction LI WHERE LRT.ReqId=LI.ReqID HAVING MAX(Status)=14)" & vbCrLf
                    Else
                        qry += " WHERE  BranchId = '" + strBranch.Replace("'", "''") + "' AND LRT.UpdatedOn NOT IN (SELECT MAX(UpdatedOn) FROM LimitRequestTransaction LI WHERE LRT.ReqId=LI.ReqID HAVING MAX(Status) IN (14,16))" & vbCrLf
                    End If
                Else
                    If strBranch = "" Or strBranch = "0" Then
                        ' Here the login is looked up in BACKOFFICELOGIN, and every entity whose
                        ' Lineage contains one of those matched entities supplies client codes
                        ' whose branches are visible.
                        qry += " WHERE BRANCHID IN ( " & _
                                " SELECT DISTINCT(BRANCHID) FROM CUSTOMERMASTER WHERE CLIENTCODE IN ( SELECT EM.entityid FROM entitymaster EM INNER JOIN " & _
                                "  ENTITYMASTER BO ON EM.Lineage LIKE '%\' + BO.ENTITYID + '\%' WHERE BO.BACKOFFICELOGIN LIKE '%\' + '" + oSearchRequest.LoginID.Trim().Replace("'", "''") + "' + '\%' " & _
                                "))  " & vbCrLf
                        qry += " AND LRT.UpdatedOn NOT IN (SELECT MAX(UpdatedOn) FROM LimitRequestTransaction LI WHERE LRT.ReqId=LI.ReqID HAVING MAX(Status)=14)" & vbCrLf
                    Else
                        qry += " WHERE  BranchId = '" + strBranch.Replace("'", "''") + "' AND LRT.UpdatedOn NOT IN (SELECT MAX(UpdatedOn) FROM LimitRequestTransaction LI WHERE LRT.ReqId=LI.ReqID HAVING MAX(Status) IN (14,16))" & vbCrLf
                    End If
                End If
                ' Keeps the transaction row whose status equals the highest status recorded at its
                ' own UpdatedOn. That UpdatedOn must also be the request's latest one once
                ' statuses 10, 14 and 17 are ignored, so in practice only the current transaction
                ' row of each request survives.
                qry += " AND STATUS = (" & vbCrLf
                qry += " SELECT MAX(STATUS) FROM LIMITREQUESTTRANSACTION LROUT WITH(NOLOCK)" & vbCrLf
                qry += " WHERE LROUT.UPDATEDON = LRT.UPDATEDON AND UPDATEDON =(" & vbCrLf
                qry += " SELECT MAX(UPDATEDON) FROM LIMITREQUESTTRANSACTION LRIIN WITH(NOLOCK) WHERE LRIIN.REQID = LROUT.REQID AND STATUS NOT IN (10,14,17))" & vbCrLf
                qry += " AND STATUS NOT IN (10,14,17)" & vbCrLf
                ' Leaves out requests whose latest transaction of all, with no statuses ignored,
                ' has status 14.
                qry += " AND REQID NOT IN"
                qry += " ("
                qry += " SELECT REQID FROM LIMITREQUESTTRANSACTION LRIIN1 WITH(NOLOCK) WHERE UPDATEDON =("
                qry += " SELECT MAX(UPDATEDON) FROM  LIMITREQUESTTRANSACTION LRIIN2 WITH(NOLOCK) WHERE LRIIN2.REQID = LRIIN1.REQID)AND STATUS IN(14)"
                qry += " AND STATUS IN(14)"
                qry += " ) "
                qry += " AND FINAL.REQID = LROUT.REQID" + vbCrLf
                ' This bAll form has no HAVING and no extra status test, so any current status
                ' passes.
                qry += " GROUP BY REQID) " & vbCrLf

            Else


                ' The filtered path repeats the same entity check and query skeleton. Only the
                ' conditions appended after the visibility clause differ.
                Dim cqry As String = "SELECT DISTINCT(EntityId) FROM EntityMaster WHERE EntityId='" & oSearchRequest.LoginID.Trim().Replace("'", "''") & "'"

                Dim dt As New DataTable
                dt = oClientDB.GetDataTable(cqry, LimitConnectionString)

                qry = "SELECT max(statuscode) STATUSCODE " & vbCrLf
                qry += ",CASE WHEN StatusDesc='ACC VERIFIED' THEN 'IN PROCESS' ELSE StatusDesc END StatusDesc,REQAMTN,APPAMT,AMT,REQID ,REQDATETIME  " & vbCrLf
                qry += ",CUSTOMERID,BRANCHID,CLIENTNAME,SEGMENT,PRODUCTTYPE,DEPOSITDATE,CHQREFNO,MICRNO,Comp_Bank_ACNo   " & vbCrLf
                qry += ",Client_Bank_Name,PaymentMode,Remarks,updatedon,isnewac,updatedby,BMAPP,RMSAPP,ACCSTATUS,RMSSTATUS   " & vbCrLf
                qry += ",ClientBankAccNo,Comp_Bank_Name  " & vbCrLf
                qry += " FROM (   " & vbCrLf
                qry += "SELECT LSM.StatusCode,LSM.StatusDesc,LPD.REQAMT REQAMTN,FINAL.APPAMT,FINAL.AMT,LT.REQID ,REQDATETIME " & vbCrLf
                qry += ",CUSTOMERID,BRANCHID,CLIENTNAME,SEGMENT,PRODUCTTYPE,DEPOSITDATE,CHQREFNO,MICRNO,Comp_Bank_ACNo " & vbCrLf
                qry += ",Client_Bank_Name,PaymentMode,Remarks,updatedon,isnewac,updatedby,BMAPP,RMSAPP,ACCSTATUS,RMSSTATUS " & vbCrLf
                qry += ",ClientBankAccNo,Comp_Bank_Name FROM(" & vbCrLf
                qry += " SELECT REQID, REQAMT,BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ " & vbCrLf
                qry += ",CASE WHEN ACCUPD<>0 AND ACCBOU=0 AND ACCREJ=0 THEN 'UPDATED' ELSE " & _
                       "CASE WHEN ACCBOU <> 0 AND ACCREJ=0 AND ACCUPD=0 THEN 'BOUNCED' ELSE " & _
                       "CASE WHEN ACCREJ <> 0 AND ACCBOU=0 AND ACCUPD=0 " & vbCrLf
                qry += " THEN 'REJECTED' ELSE '0' END END END ACCSTATUS " & vbCrLf
                qry += ",CASE WHEN RMSAPP<>0 THEN 'APPROVED' ELSE CASE WHEN RMSREJ<>0 THEN 'REJECTED' ELSE " & vbCrLf
                qry += " CASE WHEN RMSAPP=0 AND RMSREJ=0 THEN '0' END END END RMSSTATUS " & vbCrLf
                qry += ",((CASE WHEN ((CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END)>RMSAPP " & vbCrLf
                qry += " AND (CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END) > ACCUPD) THEN " & vbCrLf
                qry += " (CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END) ELSE CASE WHEN RMSAPP >ACCUPD THEN RMSAPP ELSE ACCUPD END END )- " & vbCrLf
                qry += " (CASE WHEN (RMSREJ>ACCBOU AND RMSREJ>ACCREJ) THEN RMSREJ ELSE CASE WHEN ACCBOU >ACCREJ THEN ACCBOU ELSE ACCREJ END END )) APPAMT " & vbCrLf
                qry += " ,CASE WHEN DBO.GETMAX(ACCUPD,ACCBOU,ACCREJ)>0 THEN 0 Else	CASE WHEN DBO.GETMAX(RMSAPP,RMSREJ,0)>0 " & vbCrLf
                qry += " THEN CASE WHEN (BMAPP-(CASE WHEN RMSAPP>RMSREJ THEN RMSAPP ELSE 0 END ))=0	THEN REQAMT-BMAPP" & vbCrLf
                qry += " Else BMAPP-CASE WHEN RMSAPP>RMSREJ THEN RMSAPP ELSE 0 END END Else REQAMT-BMAPP END END AMT FROM " & vbCrLf

                If oSearchRequest.Status.Trim = "IN PROCESS" Then
                    qry += "(SELECT	CASE WHEN (DBO.GETMAX(ACCBOU,ACCREJ,ACCUPD)=0) THEN REQID ELSE 0 END REQID" & vbCrLf
                Else
                    If oSearchRequest.Status.Trim <> "ALL" Then
                        qry += "(SELECT CASE WHEN DBO.GETMAX(ACCUPD,ACCBOU,ACCREJ) = 0 THEN 0 ELSE REQID END REQID" & vbCrLf
                    ElseIf oSearchRequest.Status.Trim = "ALL" Then
                        qry += "(SELECT REQID" & vbCrLf
                    End If
                End If
                qry += ",REQAMT,BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ " & vbCrLf
                qry += " FROM " & vbCrLf
                qry += " (SELECT REQID,SUM(INITIALAMT) REQAMT,SUM(BMAPPROVED) BMAPP,SUM(RMSAPPROVED) RMSAPP,SUM(RMSREJECTED) RMSREJ " & vbCrLf
                qry += " ,SUM(ACCUPDATED) ACCUPD,SUM(ACCBOUNCED) ACCBOU,SUM(ACCREJECTED) ACCREJ FROM (SELECT REQID " & vbCrLf
                qry += " ,CASE WHEN STATUS =1 THEN AMT ELSE 0 END INITIALAMT,CASE WHEN STATUS =2 THEN AMT ELSE 0 END BMAPPROVED " & vbCrLf
                qry += " ,CASE WHEN STATUS =5 THEN AMT ELSE 0 END RMSAPPROVED ,CASE WHEN STATUS =6 THEN AMT ELSE 0 END RMSREJECTED " & vbCrLf
                qry += " ,CASE WHEN STATUS =7 THEN AMT ELSE 0 END ACCUPDATED,CASE WHEN STATUS =8 THEN AMT ELSE 0 END ACCBOUNCED " & vbCrLf
                qry += " ,CASE WHEN STATUS =9 THEN AMT ELSE 0 END ACCREJECTED FROM Limitrequesttransaction WHERE Status"
                qry += "  NOT IN (10,14,16)) AS T " & vbCrLf
                qry += " GROUP BY T.REQID) AS T1 ) AS T2 WHERE T2.REQID<>0)AS FINAL INNER JOIN LIMITREQUEST LT ON LT.REQID = FINAL.REQID " & vbCrLf
                qry += " INNER JOIN LIMITREQUESTPAYMENTDETAILS LPD ON LPD.REQID = FINAL.REQID INNER JOIN Limitrequesttransaction LRT ON LRT.REQID = FINAL.REQID " & vbCrLf
                qry += " INNER JOIN LimitStatusMaster LSM ON LSM.StatusCode=LRT.Status " & vbCrLf
                If Not IsNothing(dt) And dt.Rows.Count > 0 Then
                    If strBranch = "" Or strBranch = "0" Then
                        qry += " WHERE BRANCHID IN ( SELECT DISTINCT(BRANCHID) FROM CUSTOMERMASTER WHERE CLIENTCODE IN " & _
                                "(  SELECT entityid FROM entitymaster WHERe Lineage LIKE '%\' +  '" + oSearchRequest.LoginID.Trim().Replace("'", "''") + "' + '\%'))  " & vbCrLf
                        qry += " AND LRT.UpdatedOn NOT IN (SELECT MAX(UpdatedOn) FROM LimitRequestTransaction LI WHERE LRT.ReqId=LI.ReqID HAVING MAX(Status)=14)" & vbCrLf
                    Else
                        qry += " WHERE  BranchId = '" + strBranch.Replace("'", "''") + "' AND LRT.UpdatedOn NOT IN (SELECT MAX(UpdatedOn) FROM LimitRequestTransaction LI WHERE LRT.ReqId=LI.ReqID HAVING MAX(Status) IN (14,16))" & vbCrLf
                    End If
                Else
                    If strBranch = "" Or strBranch = "0" Then
                        qry += " WHERE BRANCHID IN ( " & _
                                " SELECT DISTINCT(BRANCHID) FROM CUSTOMERMASTER WHERE CLIENTCODE IN ( SELECT EM.entityid FROM entitymaster EM INNER JOIN " & _
                                "  ENTITYMASTER BO ON EM.Lineage LIKE '%\' + BO.ENTITYID + '\%' WHERE BO.BACKOFFICELOGIN LIKE '%\' + '" + oSearchRequest.LoginID.Trim().Replace("'", "''") + "' + '\%' " & _
                                "))  " & vbCrLf
                        qry += " AND LRT.UpdatedOn NOT IN (SELECT MAX(UpdatedOn) FROM LimitRequestTransaction LI WHERE LRT.ReqId=LI.ReqID HAVING MAX(Status)=14)" & vbCrLf
                    Else
                        qry += " WHERE  BranchId = '" + strBranch.Replace("'", "''") + "' AND LRT.UpdatedOn NOT IN (SELECT MAX(UpdatedOn) FROM LimitRequestTransaction LI WHERE LRT.ReqId=LI.ReqID HAVING MAX(Status) IN (14,16))" & vbCrLf
                    End If
                End If

                ' Each criterion is skipped when it holds its "no filter" value: "@" for BranchID,
                ' PayMode and BankName, "" for ProdType, CustId, ChqRefNo and Segment, 0 for the
                ' amount bounds.
                If oSearchRequest.BranchID.Trim <> "@" Then
                    qry += " AND LT.BranchID= '" + oSearchRequest.BranchID.Trim().Replace("'", "''") + "'"
                End If
                If oSearchRequest.ProdType.Trim <> "" Then
                    qry += " AND LT.ProductType = '" + oSearchRequest.ProdType.Trim().Replace("'", "''") + "'"
                End If
                If oSearchRequest.PayMode.Trim <> "@" Then
                    qry += " AND LPD.Paymentmode = '" + oSearchRequest.PayMode.Trim().Replace("'", "''") + "'"
                End If
                If oSearchRequest.CustId.Trim <> "" Then
                    qry += " AND LT.CustomerID= '" + oSearchRequest.CustId.Trim().Replace("'", "''") + "'"
                End If
                ' Both amount bounds are inclusive and compare against LPD.ReqAmt. They are
                ' concatenated as numbers, so they are not quoted.
                If oSearchRequest.AmtGreaterThan <> 0 Then
                    qry += " AND LPD.ReqAmt >= " & oSearchRequest.AmtGreaterThan
                End If
                If oSearchRequest.ChqRefNo.Trim <> "" Then
                    qry += " AND LPD.ChqRefNo ='" + oSearchRequest.ChqRefNo.Trim.Replace("'", "''") + "'"
                End If
                If oSearchRequest.AmtLessThan <> 0 Then
                    qry += " AND LPD.ReqAmt <= " & oSearchRequest.AmtLessThan
                End If
                If oSearchRequest.Segment.Trim <> "" Then
                    qry += " AND LT.Segment='" + oSearchRequest.Segment.Trim().Replace("'", "''") + "'"
                End If
                If oSearchRequest.BankName.Trim <> "@" Then
                    qry += " AND LPD.Comp_Bank_Name = '" + oSearchRequest.BankName.Trim().Replace("'", "''") + "'"
                End If

                ' "UPDATED" adds HAVING MAX(STATUS)=7 to the current-row test, so only requests
                ' whose current status is 7 remain.
                If oSearchRequest.Status.Trim = "UPDATED" Then

                    qry += " AND STATUS = (" & vbCrLf
                    qry += " SELECT MAX(STATUS) FROM LIMITREQUESTTRANSACTION LROUT WITH(NOLOCK)" & vbCrLf
                    qry += " WHERE LROUT.UPDATEDON = LRT.UPDATEDON AND UPDATEDON =(" & vbCrLf
                    qry += " SELECT MAX(UPDATEDON) FROM LIMITREQUESTTRANSACTION LRIIN WITH(NOLOCK) WHERE LRIIN.REQID = LROUT.REQID AND STATUS NOT IN (10,14,17))" & vbCrLf
                    qry += " AND STATUS NOT IN (10,14,17)" & vbCrLf
                    qry += " AND REQID NOT IN"
                    qry += " ("
                    qry += " SELECT REQID FROM LIMITREQUESTTRANSACTION LRIIN1 WITH(NOLOCK) WHERE UPDATEDON =("
                    qry += " SELECT MAX(UPDATEDON) FROM  LIMITREQUESTTRANSACTION LRIIN2 WITH(NOLOCK) WHERE LRIIN2.REQID = LRIIN1.REQID)AND STATUS IN(14)"
                    qry += " AND STATUS IN(14)"
                    qry += " ) "
                    qry += " AND FINAL.REQID = LROUT.REQID" + vbCrLf
                    qry += " GROUP BY REQID HAVING MAX(STATUS) = 7)  " & vbCrLf

                ElseIf oSearchRequest.Status.Trim = "IN PROCESS" Then
                    ' "IN PROCESS" does not use the current-row test. It keeps the row at the
                    ' latest UpdatedOn among statuses other than 7, 8, 9, 10 and 16, and excludes
                    ' any request that ever had status 14.
                    qry += " AND LRT.UpdatedOn IN ( SELECT MAX(UpdatedOn) FROM LimitRequestTransaction LRI WHERE LRI.ReqId=LRT.ReqId AND LRI.Status NOT IN (7,8,9,10,16))" & vbCrLf & _
                            " AND LRT.REQID NOT IN (SELECT REQID FROM LimitRequestTransaction LI WHERE LI.Status=14 )" & vbCrLf
                    ' iVerified narrows the statuscode: 0 or -1 allows 1 and 17, 1 allows only 17,
                    ' 2 allows only 1. Any other value adds no restriction.
                    If oSearchRequest.iVerified = 0 Or oSearchRequest.iVerified = -1 Then
                        qry += " and statuscode in(1,17)"
                    ElseIf oSearchRequest.iVerified = 1 Then
                        qry += "and statuscode in(17)"
                    ElseIf oSearchRequest.iVerified = 2 Then
                        qry += " and statuscode in(1)"
                    End If
                ElseIf oSearchRequest.Status.Trim = "BOUNCED" Then

                    ' "BOUNCED" uses the current-row test and also requires that row's Status to
                    ' be 8.
                    qry += " AND STATUS = (" & vbCrLf
                    qry += " SELECT MAX(STATUS) FROM LIMITREQUESTTRANSACTION LROUT WITH(NOLOCK)" & vbCrLf
                    qry += " WHERE LROUT.UPDATEDON = LRT.UPDATEDON AND UPDATEDON =(" & vbCrLf
                    qry += " SELECT MAX(UPDATEDON) FROM LIMITREQUESTTRANSACTION LRIIN WITH(NOLOCK) WHERE LRIIN.REQID = LROUT.REQID AND STATUS NOT IN (10,14,17))" & vbCrLf
                    qry += " AND STATUS NOT IN (10,14,17)" & vbCrLf
                    qry += " AND REQID NOT IN"
                    qry += " ("
                    qry += " SELECT REQID FROM LIMITREQUESTTRANSACTION LRIIN1 WITH(NOLOCK) WHERE UPDATEDON =("
                    qry += " SELECT MAX(UPDATEDON) FROM  LIMITREQUESTTRANSACTION LRIIN2 WITH(NOLOCK) WHERE LRIIN2.REQID = LRIIN1.REQID)AND STATUS IN(14)"
                    qry += " AND STATUS IN(14)"
                    qry += " ) "
                    qry += " AND FINAL.REQID = LROUT.REQID" + vbCrLf
                    qry += " GROUP BY REQID) AND Status=8 " & vbCrLf
                ElseIf oSearchRequest.Status.Trim = "REJECTED" Then

                    ' "REJECTED" works the same way as "BOUNCED" but requires Status 9.
                    qry += " AND STATUS = (" & vbCrLf
                    qry += " SELECT MAX(STATUS) FROM LIMITREQUESTTRANSACTION LROUT WITH(NOLOCK)" & vbCrLf
                    qry += " WHERE LROUT.UPDATEDON = LRT.UPDATEDON AND UPDATEDON =(" & vbCrLf
                    qry += " SELECT MAX(UPDATEDON) FROM LIMITREQUESTTRANSACTION LRIIN WITH(NOLOCK) WHERE LRIIN.REQID = LROUT.REQID AND STATUS NOT IN (10,14,17))" & vbCrLf
                    qry += " AND STATUS NOT IN (10,14,17)" & vbCrLf
                    qry += " AND REQID NOT IN"
                    qry += " ("
                    qry += " SELECT REQID FROM LIMITREQUESTTRANSACTION LRIIN1 WITH(NOLOCK) WHERE UPDATEDON =("
                    qry += " SELECT MAX(UPDATEDON) FROM  LIMITREQUESTTRANSACTION LRIIN2 WITH(NOLOCK) WHERE LRIIN2.REQID = LRIIN1.REQID)AND STATUS IN(14)"
                    qry += " AND STATUS IN(14)"
                    qry += " ) "
                    qry += " AND FINAL.REQID = LROUT.REQID" + vbCrLf
                    qry += " GROUP BY REQID) AND Status=9 " & vbCrLf
                ElseIf oSearchRequest.Status.Trim = "ALL" Then

                    ' "ALL" applies only the current-row test. A Status value matching none of
                    ' these branches adds no status clause, but it still passes through the REQID
                    ' zeroing above as a non-"ALL" value.
                    qry += " AND STATUS = (" & vbCrLf
                    qry += " SELECT MAX(STATUS) FROM LIMITREQUESTTRANSACTION LROUT WITH(NOLOCK)" & vbCrLf
                    qry += " WHERE LROUT.UPDATEDON = LRT.UPDATEDON AND UPDATEDON =(" & vbCrLf
                    qry += " SELECT MAX(UPDATEDON) FROM LIMITREQUESTTRANSACTION LRIIN WITH(NOLOCK) WHERE LRIIN.REQID = LROUT.REQID AND STATUS NOT IN (10,14,17))" & vbCrLf
                    qry += " AND STATUS NOT IN (10,14,17)" & vbCrLf
                    qry += " AND REQID NOT IN"
                    qry += " ("
                    qry += " SELECT REQID FROM LIMITREQUESTTRANSACTION LRIIN1 WITH(NOLOCK) WHERE UPDATEDON =("
                    qry += " SELECT MAX(UPDATEDON) FROM  LIMITREQUESTTRANSACTION LRIIN2 WITH(NOLOCK) WHERE LRIIN2.REQID = LRIIN1.REQID)AND STATUS IN(14)"
                    qry += " AND STATUS IN(14)"
                    qry += " ) "
                    qry += " AND FINAL.REQID = LROUT.REQID" + vbCrLf
                    qry += " GROUP BY REQID) " & vbCrLf
                End If
                ' The upper bound is moved to 23:59:59 of ToDate so that BETWEEN includes requests
                ' made at any time on the last day. For example, a ToDate of 5 March covers up to
                ' the last second of 5 March.
                If oSearchRequest.bDate Then
                    qry += " AND reqdatetime between " & D2N(oSearchRequest.FromDate) & " and " & D2N(CType(oSearchRequest.ToDate.ToString("dd-MMM-yyyy 23:59:59"), Date))
                End If
            End If
            ' Shared by both paths: any request that has ever had a status-11 transaction is
            ' dropped. The two closing parentheses end the derived table T that began after the
            ' outer FROM.
            qry += " AND LT.REQID NOT IN (SELECT REQID FROM LimitRequestTransaction WHERE Status=11 " & vbCrLf
            qry += " )) AS T " & vbCrLf
            ' Grouping on every column except statuscode folds rows that differ only in status
            ' code into one, with the highest code kept. Rows that differ in updatedon or
            ' updatedby stay separate.
            qry += " GROUP BY StatusDesc,REQAMTN,APPAMT,AMT,REQID ,REQDATETIME " & vbCrLf
            qry += " ,CUSTOMERID,BRANCHID,CLIENTNAME,SEGMENT,PRODUCTTYPE,DEPOSITDATE,CHQREFNO,MICRNO,Comp_Bank_ACNo " & vbCrLf
            qry += " ,Client_Bank_Name,PaymentMode,Remarks,updatedon,isnewac,updatedby,BMAPP,RMSAPP,ACCSTATUS,RMSSTATUS " & vbCrLf
            qry += " ,ClientBankAccNo,Comp_Bank_Name"

            ' The same helper and connection string as the entity check are used. A Nothing result
            ' is reported separately from an empty table.
            oDT = oClientDB.GetDataTable(qry, LimitConnectionString)
            If Not IsNothing(oDT) Then
                ' Only a non-empty table counts as success; an empty one returns False with a
                ' not-found message and no oRetObject.
                If oDT.Rows.Count >= 1 Then
                    oFuncResponse.bStatus = True
                    oFuncResponse.Msg = ""
                    oFuncResponse.oRetObject = oDT
                Else
                    oFuncResponse.Msg = "No Limit Details found"
                End If
            Else
                oFuncResponse.Msg = "Unable to get limit Details"
            End If


            Return oFuncResponse
        Catch ex As Exception
            ' Any exception while building or running the query is logged and turned into a
            ' generic failure response instead of being rethrown.
            ErrorLog(ex)
            oFuncResponse.bStatus = False
            oFuncResponse.Msg = "Failed to Process Request"
            Return oFuncResponse
        End Try
    End Function
#End Region
#End Region

End Class

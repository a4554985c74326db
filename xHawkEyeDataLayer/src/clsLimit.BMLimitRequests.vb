' Searches limit requests for a branch-level view by building one SQL statement from a search
' request and returning the rows as a DataTable inside a FuncResponse. The query sums each
' request's transaction amounts by status code and derives approval and outstanding figures in
' nested derived tables. It then joins back to the request, payment-detail, transaction and
' status-master tables. The rows a login can see are limited either to the one branch from
' GetBranchIDFORLogin or, when that yields no branch, to branches of customers under the login's
' entity lineage. With bAll the view is fixed to requests still at BM level; otherwise status,
' amount, bank, date and other search fields narrow the result.
Partial Public Class clsLimit


#Region "Fetch Limit Request"

    ''' <summary>
    ''' Runs the built text against LimitConnectionString through clsADO.GetDataTable. The response
    ''' has bStatus True, with the DataTable in oRetObject, only when at least one row comes back;
    ''' an empty table or Nothing leaves bStatus False with a message.
    ''' </summary>
    Public Function FetchLimitRequestBM(ByVal oSearchRequest As xHawkEyeStructures.clsLimit.SearchLimitRequest) As ClassLibrary.mdlStructure.FuncResponse

        Dim objFuncResponse As New ClassLibrary.mdlStructure.FuncResponse
        Dim strLoginId As String = ""
        Try
            objFuncResponse.bStatus = False

            Dim strQuery As String
            Dim dtData As DataTable
            Dim objADO As New ClassLibrary.clsADO
            dtData = Nothing

            '*****************************************************************
            Dim branchId As String = GetBranchIDFORLogin(oSearchRequest.LoginID.Trim())



            ' With bAll the other search fields are ignored. Only the branch or lineage limit, the
            ' latest-row condition with its status-2 cap, and the final status 11 exclusion filter
            ' the rows. An empty or "0" branchId means the login has no fixed branch, so lineage
            ' replaces the BranchId equality.
            If oSearchRequest.bAll = True Then

                ' A row here means the login is itself an EntityId, so its own ID can be looked
                ' for inside other entities' Lineage paths. Doubling quotes keeps the login inside
                ' the SQL string literal.
                Dim strUserchQry As String = "SELECT DISTINCT(EntityId) FROM EntityMaster WITH(NOLOCK) WHERE EntityId='" & oSearchRequest.LoginID.Trim().Replace("'", "''") & "'"
                Dim dtUserData As New DataTable
                dtUserData = objADO.GetDataTable(strUserchQry, LimitConnectionString)


                ' FINAL redefines BMAPP from the inner level's sums. For BMAPP 1200 over REQAMT
                ' 1000 with RMSAPP 100 it becomes 1200-1000+100 = 300. With RMSAPP 0 and BMAPP
                ' within REQAMT it becomes BMAPP-RMSREJ. The SQL lines starting with -- are
                ' inactive, and the vbCrLf after each one ends that comment so ", BMAPP APPAMT"
                ' stays live.
                strQuery = "SELECT LSM.StatusCode,LSM.StatusDesc,LPD.REQAMT REQAMTN," _
                          & "LT.REQID,FINAL.APPAMT,FINAL.AMT,* " _
                          & "FROM(" & vbCrLf _
                          & " SELECT REQID,APPAMT,REQAMT,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ,ACCSTATUS,RMSSTATUS,AMT," _
                          & vbCrLf & " CASE WHEN RMSAPP > 0 AND RMSREJ=0 AND BMAPP<=REQAMT THEN RMSAPP-RMSREJ ELSE " _
                          & vbCrLf & " CASE WHEN RMSAPP > 0 AND RMSREJ<>0 AND BMAPP<=REQAMT THEN RMSAPP ELSE " _
                          & vbCrLf & " CASE WHEN RMSAPP<=0 AND BMAPP<=REQAMT THEN BMAPP-RMSREJ ELSE BMAPP-REQAMT+RMSAPP END END END BMAPP " _
                          & vbCrLf & " FROM( " _
                          & vbCrLf & " SELECT REQID, REQAMT,BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ " _
                          & vbCrLf & ",CASE WHEN ACCUPD<>0 AND ACCBOU=0 AND ACCREJ=0 THEN 'UPDATED' ELSE CASE WHEN ACCBOU <> 0 AND ACCUPD=0 AND ACCREJ=0 THEN 'BOUNCED' ELSE " _
                          & vbCrLf & " CASE WHEN ACCREJ <> 0 AND ACCBOU=0 AND ACCUPD=0 THEN 'REJECTED' ELSE '' END END END ACCSTATUS " _
                          & vbCrLf & ",CASE WHEN RMSAPP<>0 THEN 'APPROVED' ELSE CASE WHEN RMSREJ<>0 THEN 'REJECTED' ELSE " _
                          & vbCrLf & " CASE WHEN RMSAPP=0 AND RMSREJ=0 THEN '0' END END END RMSSTATUS " _
                          & vbCrLf & "--((CASE WHEN ((CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END)>RMSAPP " _
                          & vbCrLf & " --AND (CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END) > ACCUPD) THEN " _
                          & vbCrLf & " --(CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END) ELSE CASE WHEN RMSAPP >ACCUPD THEN RMSAPP ELSE ACCUPD END END )- " _
                          & vbCrLf & " --(CASE WHEN (RMSREJ>ACCBOU AND RMSREJ>ACCREJ) THEN RMSREJ ELSE CASE WHEN ACCBOU >ACCREJ THEN ACCBOU ELSE ACCREJ END END )) APPAMT " _
                          & vbCrLf & ", BMAPP APPAMT " _
                           & vbCrLf & " ,CASE WHEN DBO.GETMAX(ACCUPD,ACCBOU,ACCREJ)>0 THEN 0 Else	CASE WHEN DBO.GETMAX(RMSAPP,RMSREJ,0)>0 " _
                           & vbCrLf & " THEN CASE WHEN (BMAPP-(CASE WHEN RMSAPP>RMSREJ THEN RMSAPP ELSE 0 END ))=0	THEN REQAMT-BMAPP" _
                           & vbCrLf & " Else BMAPP-CASE WHEN RMSAPP>RMSREJ THEN RMSAPP ELSE 0 END END Else REQAMT-BMAPP END END AMT FROM " & vbCrLf
                ' T2 only passes the summed columns through here, and WHERE T2.REQID <> 0 drops
                ' any request whose REQID is 0.
                strQuery = strQuery & " (SELECT REQID," _
                        & vbCrLf & " REQAMT,BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ " & vbCrLf
                ' Each transaction row adds its AMT to exactly one status column, so rows at
                ' status 1 for 1000 and status 2 for 600 give REQAMT 1000 and BMAPP 600. Statuses
                ' outside these seven add nothing. The trailing joins repeat FINAL's row once per
                ' transaction row of the request.
                strQuery = strQuery & " FROM " _
                        & vbCrLf & " (SELECT REQID,SUM(INITIALAMT) REQAMT,SUM(BMAPPROVED) BMAPP,SUM(RMSAPPROVED) RMSAPP,SUM(RMSREJECTED) RMSREJ " _
                        & vbCrLf & " ,SUM(ACCUPDATED) ACCUPD,SUM(ACCBOUNCED) ACCBOU,SUM(ACCREJECTED) ACCREJ FROM (SELECT REQID " _
                         & vbCrLf & " ,CASE WHEN STATUS =1 THEN AMT ELSE 0 END INITIALAMT,CASE WHEN STATUS =2 THEN AMT ELSE 0 END BMAPPROVED " _
                         & vbCrLf & " ,CASE WHEN STATUS =5 THEN AMT ELSE 0 END RMSAPPROVED ,CASE WHEN STATUS =6 THEN AMT ELSE 0 END RMSREJECTED " _
                         & vbCrLf & " ,CASE WHEN STATUS =7 THEN AMT ELSE 0 END ACCUPDATED,CASE WHEN STATUS =8 THEN AMT ELSE 0 END ACCBOUNCED " _
                         & vbCrLf & " ,CASE WHEN STATUS =9 THEN AMT ELSE 0 END ACCREJECTED FROM Limitrequesttransaction  WITH(NOLOCK) ) AS T " _
                         & vbCrLf & " GROUP BY T.REQID) AS T1 ) AS T2" _
                         & vbCrLf & " WHERE T2.REQID <> 0 ) AS T3) AS FINAL INNER JOIN LIMITREQUEST LT  WITH(NOLOCK) ON LT.REQID = FINAL.REQID " _
                         & vbCrLf & " INNER JOIN LIMITREQUESTPAYMENTDETAILS LPD ON LPD.REQID = FINAL.REQID INNER JOIN Limitrequesttransaction LRT " _
                         & " WITH(NOLOCK) ON LRT.REQID = FINAL.REQID " _
                         & " INNER JOIN LimitStatusMaster LSM ON LSM.StatusCode=LRT.Status"

                ' The conditions added below begin with AND and no WHERE, so they extend the ON
                ' clause of the LimitStatusMaster join. For an inner join this filters rows just
                ' as a WHERE would.
                If Not IsNothing(dtUserData) And dtUserData.Rows.Count > 0 Then
                    If branchId = "" Or branchId = "0" Then
                        ' Lineage is matched as a backslash-delimited segment, so a login X
                        ' matches any entity whose path contains \X\. The UpdatedON subquery keeps
                        ' only the request's latest transaction row. Through HAVING MAX(Status)<=2
                        ' it returns nothing once any transaction is past status 2; a request with
                        ' statuses 1, 2 and 5 has maximum 5 and drops out.
                        strQuery = strQuery & " AND BRANCHID IN (" & vbCrLf _
                        & " SELECT DISTINCT(BRANCHID) FROM CUSTOMERMASTER  WITH(NOLOCK) WHERE CLIENTCODE IN ( " & vbCrLf _
                        & " SELECT entityid FROM entitymaster  WITH(NOLOCK) WHERe Lineage LIKE '%\' +  '" & oSearchRequest.LoginID.Trim().Replace("'", "''") & "' + '\%'))" & vbCrLf _
                        & " AND UpdatedON IN (SELECT MAX(UpdatedON) FROM LimitRequestTransaction LI  WITH(NOLOCK) WHERE LRT.ReqId=LI.ReqId HAVING MAX(Status)<=2) " & vbCrLf


                    Else

                        ' A known branch replaces the lineage search with a single BranchId
                        ' equality, and the same latest-row condition and status-2 cap still
                        ' apply.
                        strQuery = strQuery & " AND  BranchId = '" & branchId.Replace("'", "''") & "'" & vbCrLf _
                                              & " AND UpdatedON IN (SELECT MAX(UpdatedON) FROM LimitRequestTransaction LI  WITH(NOLOCK) WHERE LRT.ReqId=LI.ReqId HAVING MAX(Status)<=2) " & vbCrLf

                    End If


                Else


                    ' The login is not itself an EntityId here, so it is matched as a segment of
                    ' BACKOFFICELOGIN. Every matching entity's lineage is searched. No match
                    ' selects nothing.
                    If branchId = "" Or branchId = "0" Then
                        strQuery = strQuery & " AND BRANCHID IN ( " & vbCrlf _
                                & " SELECT DISTINCT(BRANCHID) FROM CUSTOMERMASTER  WITH(NOLOCK) WHERE CLIENTCODE IN (" & vbCrlf _
                                & " SELECT EM.entityid FROM entitymaster EM  WITH(NOLOCK) INNER JOIN " & vbCrlf _
                                & " ENTITYMASTER BO  WITH(NOLOCK) ON EM.Lineage LIKE '%\' + BO.ENTITYID + '\%' " & vbCrlf _
                                & " WHERE BO.BACKOFFICELOGIN LIKE '%\' + '" & oSearchRequest.LoginID.Trim().Replace("'", "''") & "' + '\%' ))  " & vbCrlf _
                                & " AND UpdatedON IN (SELECT MAX(UpdatedON) FROM LimitRequestTransaction LI  WITH(NOLOCK) WHERE LRT.ReqId=LI.ReqId HAVING MAX(Status)<=2) " & vbCrlf


                    Else

                        strQuery = strQuery & " AND  BranchId = '" & branchId.Replace("'", "''") & "'" & vbCrLf _
                                                  & " AND UpdatedON IN (SELECT MAX(UpdatedON) FROM LimitRequestTransaction LI  WITH(NOLOCK) WHERE LRT.ReqId=LI.ReqId HAVING MAX(Status)<=2) " & vbCrLf

                    End If
                End If
            Else

                ' This is the same EntityId check as on the bAll path, and it again chooses
                ' between lineage by EntityId and lineage through BACKOFFICELOGIN.
                Dim strUserchQry As String = "SELECT DISTINCT(EntityId) FROM EntityMaster  WITH(NOLOCK) WHERE EntityId='" & oSearchRequest.LoginID.Trim().Replace("'", "''") & "'"
                Dim dtUserData As New DataTable
                dtUserData = objADO.GetDataTable(strUserchQry, LimitConnectionString)


                ' The outer two levels match the bAll query, except that the APPAMT expression and
                ' the T2 opener depend on the requested Status.
                strQuery = "SELECT LSM.StatusCode,LSM.StatusDesc,LPD.REQAMT REQAMTN,LT.REQID,FINAL.APPAMT,FINAL.AMT,* FROM" _
                        & "(" & vbCrLf _
                        & " SELECT REQID,APPAMT,REQAMT,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ,ACCSTATUS,RMSSTATUS,AMT," _
                        & vbCrLf & " CASE WHEN RMSAPP > 0 AND RMSREJ=0 AND BMAPP<=REQAMT THEN RMSAPP-RMSREJ ELSE " _
                        & vbCrLf & " CASE WHEN RMSAPP > 0 AND RMSREJ<>0 AND BMAPP<=REQAMT THEN RMSAPP ELSE " _
                        & vbCrLf & " CASE WHEN RMSAPP<=0 AND BMAPP<=REQAMT THEN BMAPP-RMSREJ ELSE BMAPP-REQAMT+RMSAPP END END END BMAPP " _
                        & vbCrLf & " FROM(" _
                        & vbCrLf & " SELECT REQID, REQAMT,BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ " _
                        & vbCrLf & ",CASE WHEN ACCUPD<>0 AND ACCBOU=0 AND ACCREJ=0 THEN 'UPDATED' ELSE CASE WHEN ACCBOU <> 0 AND ACCUPD=0 AND ACCREJ=0 THEN 'BOUNCED' ELSE " _
                        & vbCrLf & " CASE WHEN ACCREJ <> 0 AND ACCBOU=0 AND ACCUPD=0 THEN 'REJECTED' ELSE '' END END END ACCSTATUS " _
                        & vbCrLf & ",CASE WHEN RMSAPP<>0 THEN 'APPROVED' ELSE CASE WHEN RMSREJ<>0 THEN 'REJECTED' ELSE " _
                        & vbCrLf & " CASE WHEN RMSAPP=0 AND RMSREJ=0 THEN '0' END END END RMSSTATUS " _
                        & vbCrLf

                Dim blnFlag As Boolean = False

                ' APPROVED gets the simpler APPAMT: BMAPP, or BMAPP-REQAMT+RMSAPP when BM approved
                ' more than was requested. Every other status, "@" included, uses the general
                ' expression below.
                If oSearchRequest.Status.Trim() <> "@" Then
                    If oSearchRequest.Status.Trim() = "APPROVED" Then
                        strQuery = strQuery & " , CASE WHEN BMAPP>REQAMT THEN BMAPP-REQAMT+RMSAPP ELSE BMAPP END  APPAMT"

                    Else
                        blnFlag = True
                    End If
                Else
                    blnFlag = True
                End If

                If blnFlag Then
                    ' APPAMT here is the largest of RMSAPP, ACCUPD and BMAPP, minus the largest of
                    ' RMSREJ, ACCBOU and ACCREJ; BMAPP counts only while RMSAPP is not positive.
                    ' With BMAPP 500 and all else 0 it gives 500. With RMSAPP 300 and RMSREJ 100
                    ' it gives 300-100 = 200.
                    strQuery = strQuery & ",((CASE WHEN ((CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END)>RMSAPP " _
                                        & vbCrLf & "AND (CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END) > ACCUPD) THEN " _
                                        & vbCrLf & " (CASE WHEN RMSAPP>0 THEN 0 ELSE BMAPP END) ELSE CASE WHEN RMSAPP >ACCUPD THEN RMSAPP ELSE ACCUPD END END )- " _
                                        & vbCrLf & " (CASE WHEN (RMSREJ>ACCBOU AND RMSREJ>ACCREJ) THEN RMSREJ ELSE CASE WHEN ACCBOU >ACCREJ THEN ACCBOU ELSE" _
                                        & vbCrLf & " ACCREJ END END )) APPAMT " _
                                        & vbCrLf

                End If

                ' AMT is 0 once DBO.GETMAX of the three account-stage sums is positive. Otherwise,
                ' with any RMS amount, it is BMAPP less RMSAPP when RMSAPP exceeds RMSREJ (500-300
                ' = 200), or REQAMT-BMAPP if that difference is zero. With no RMS amount it is
                ' REQAMT-BMAPP, e.g. 1000-600 = 400.
                strQuery = strQuery & " ,CASE WHEN DBO.GETMAX(ACCUPD,ACCBOU,ACCREJ)>0 THEN 0 Else	CASE WHEN DBO.GETMAX(RMSAPP,RMSREJ,0)>0 " _
                            & vbCrLf & " THEN CASE WHEN (BMAPP-(CASE WHEN RMSAPP>RMSREJ THEN RMSAPP ELSE 0 END ))=0	THEN REQAMT-BMAPP" _
                            & vbCrLf & " Else BMAPP-CASE WHEN RMSAPP>RMSREJ THEN RMSAPP ELSE 0 END END Else REQAMT-BMAPP END END AMT FROM " & vbCrLf
                ' blnFlag is reused here: True now means the T2 level filters requests. APPROVED
                ' and RMSSTATUS turn that off by wrapping T1 in a plain SELECT *.
                blnFlag = True
                If oSearchRequest.Status.Trim() <> "@" Then
                    If oSearchRequest.Status.Trim() = "APPROVED" OrElse oSearchRequest.Status.Trim() = "RMSSTATUS" Then
                        strQuery = strQuery & " (SELECT * FROM "
                        blnFlag = False
                    Else

                    End If
                End If

                If blnFlag Then
                    ' Requests to leave out get REQID 0, which the later WHERE T2.REQID <> 0
                    ' removes. With no bounced or rejected amounts, REQAMT 1000, BMAPP 600 and no
                    ' RMS amounts map to 0, as does REQAMT equal to BMAPP with no RMS amounts. A
                    ' negative REQAMT-BMAPP matches no branch and yields NULL, which is dropped
                    ' too. With bounced or rejected amounts, a request stays only when RMSREJ,
                    ' ACCBOU and ACCREJ are all non-zero and RMSAPP is zero.
                    strQuery = strQuery & " (SELECT	CASE WHEN (DBO.GETMAX(ACCBOU,ACCREJ,0)=0) THEN " & vbCrLf _
                                     & " CASE WHEN (REQAMT-BMAPP >0) THEN " & vbCrLf _
                                     & " CASE WHEN  BMAPP >0 AND RMSAPP > 0 THEN REQID Else " & vbCrLf _
                                     & " CASE WHEN BMAPP=0 AND RMSAPP = 0 THEN REQID ELSE " & vbCrLf _
                                     & " CASE WHEN RMSREJ <> 0 THEN REQID ELSE " & vbCrLf _
                                     & " CASE WHEN RMSAPP =0 AND RMSREJ=0 AND BMAPP <> 0 " & vbCrLf _
                                     & " THEN 0 ELSE REQID END END End End ELSE CASE WHEN (REQAMT-BMAPP)=0 THEN " & vbCrLf _
                                     & " CASE WHEN RMSREJ>0 AND RMSAPP=0 THEN REQID ELSE " & vbCrLf _
                                     & " CASE WHEN  RMSAPP>0 AND BMAPP>RMSAPP THEN REQID ELSE 0 END END END END Else " & vbCrLf _
                                     & " CASE WHEN RMSREJ <> 0 AND RMSAPP=0  AND  ACCBOU <>0 AND ACCREJ<>0 THEN REQID ELSE " & vbCrLf _
                                     & " CASE WHEN RMSAPP<>0 AND RMSREJ<>0 AND  ACCBOU <>0 AND ACCREJ<>0   THEN 0 ELSE " & vbCrLf _
                                     & " CASE WHEN RMSAPP<>0 AND RMSREJ=0  AND  ACCBOU <>0 AND ACCREJ<>0   THEN 0 ELSE " & vbCrLf _
                                     & " CASE WHEN RMSREJ <> 0 AND RMSAPP=0 AND  ACCBOU <>0 AND ACCREJ<>0  THEN REQID ELSE 0 END END END END END REQID," & vbCrLf _
                                     & " REQAMT,BMAPP,RMSAPP,RMSREJ,ACCUPD,ACCBOU,ACCREJ " & vbCrLf _
                                     & " FROM " & vbCrLf
                End If

                ' The closing ") AS T2 ... ) AS T3) AS FINAL" balances whichever T2 opener was
                ' chosen above. Each opener must therefore leave exactly one parenthesis open.
                strQuery = strQuery & " (SELECT REQID,SUM(INITIALAMT) REQAMT,SUM(BMAPPROVED) BMAPP,SUM(RMSAPPROVED) RMSAPP,SUM(RMSREJECTED) RMSREJ " _
                        & vbCrLf & " ,SUM(ACCUPDATED) ACCUPD,SUM(ACCBOUNCED) ACCBOU,SUM(ACCREJECTED) ACCREJ FROM (SELECT REQID " _
                        & vbCrLf & " ,CASE WHEN STATUS =1 THEN AMT ELSE 0 END INITIALAMT,CASE WHEN STATUS =2 THEN AMT ELSE 0 END BMAPPROVED " _
                        & vbCrLf & " ,CASE WHEN STATUS =5 THEN AMT ELSE 0 END RMSAPPROVED ,CASE WHEN STATUS =6 THEN AMT ELSE 0 END RMSREJECTED " _
                        & vbCrLf & " ,CASE WHEN STATUS =7 THEN AMT ELSE 0 END ACCUPDATED,CASE WHEN STATUS =8 THEN AMT ELSE 0 END ACCBOUNCED " _
                        & vbCrLf & " ,CASE WHEN STATUS =9 THEN AMT ELSE 0 END ACCREJECTED FROM Limitrequesttransaction  WITH(NOLOCK) ) AS T " _
                        & vbCrLf & " GROUP BY T.REQID) AS T1 ) AS T2 WHERE T2.REQID <> 0 ) AS T3) " _
                        & vbCrLf & " AS FINAL INNER JOIN LIMITREQUEST LT  WITH(NOLOCK) ON LT.REQID = FINAL.REQID " _
                        & vbCrLf & " INNER JOIN LIMITREQUESTPAYMENTDETAILS LPD  WITH(NOLOCK) ON LPD.REQID = FINAL.REQID INNER JOIN Limitrequesttransaction LRT " _
                        & " WITH(NOLOCK) ON LRT.REQID = FINAL.REQID " _
                        & " INNER JOIN LimitStatusMaster LSM  WITH(NOLOCK) ON LSM.StatusCode=LRT.Status"

                ' No latest-row condition is added on this path, so with Status "@" a request
                ' appears once per joined transaction row. The lineage filter starts with AND and
                ' joins the ON clause, while a known branch starts the WHERE clause. The filters
                ' after it all begin with AND and attach to whichever came last.
                If Not IsNothing(dtUserData) And dtUserData.Rows.Count > 0 Then
                    If branchId = "" Or branchId = "0" Then
                        strQuery = strQuery & " AND BRANCHID IN (" & vbCrlf _
                                            & " SELECT DISTINCT(BRANCHID) FROM CUSTOMERMASTER  WITH(NOLOCK) WHERE CLIENTCODE IN ( " & vbCrlf _
                                            & " SELECT entityid FROM entitymaster  WITH(NOLOCK) WHERe Lineage LIKE '%\' +  '" & oSearchRequest.LoginID.Trim().Replace("'", "''") & "' + '\%'))  "


                    Else

                        strQuery = strQuery & " WHERE  BranchId = '" & branchId.Replace("'", "''") & "'"

                    End If

                Else


                    If branchId = "" Or branchId = "0" Then
                        strQuery = strQuery & " AND BRANCHID IN ( " & vbCrlf _
                                & " SELECT DISTINCT(BRANCHID) FROM CUSTOMERMASTER  WITH(NOLOCK) WHERE CLIENTCODE IN (" & vbCrlf _
                                & " SELECT EM.entityid FROM entitymaster EM  WITH(NOLOCK) INNER JOIN " & vbCrlf _
                                & " ENTITYMASTER BO  WITH(NOLOCK) ON EM.Lineage LIKE '%\' + BO.ENTITYID + '\%' " & vbCrlf _
                                & " WHERE BO.BACKOFFICELOGIN LIKE '%\' + '" & oSearchRequest.LoginID.Trim().Replace("'", "''") & "' + '\%' ))   "

                    Else

                        strQuery = strQuery & " WHERE  BranchId = '" & branchId.Replace("'", "''") & "'"

                    End If
                End If


                ' "@" in BranchID, PayMode or BankName, and an empty ProdType, CustId, ChqRefNo or
                ' Segment, each mean no filter on that field.
                If oSearchRequest.BranchID.Trim() <> "@" Then strQuery = strQuery & " AND LT.BranchID= '" & oSearchRequest.BranchID.Trim().Replace("'", "''") & "'"
                If oSearchRequest.ProdType.Trim() <> "" Then strQuery = strQuery & " AND LT.ProductType = '" & oSearchRequest.ProdType.Trim().Replace("'", "''") & "'"
                If oSearchRequest.PayMode.Trim() <> "@" Then strQuery = strQuery & " AND LPD.Paymentmode = '" & oSearchRequest.PayMode.Trim().Replace("'", "''") & "'"
                If oSearchRequest.CustId.Trim() <> "" Then strQuery = strQuery & " AND LT.CustomerID= '" & oSearchRequest.CustId.Trim().Replace("'", "''") & "'"
                ' A zero amount bound is skipped. Non-zero bounds are inclusive and appended as
                ' numbers, so AmtGreaterThan 5000 with AmtLessThan 10000 keeps ReqAmt from 5000 to
                ' 10000.
                If oSearchRequest.AmtGreaterThan <> 0 Then strQuery = strQuery & " AND LPD.ReqAmt >= " & oSearchRequest.AmtGreaterThan
                If oSearchRequest.ChqRefNo.Trim() <> "" Then strQuery = strQuery & " AND LPD.ChqRefNo = '" & oSearchRequest.ChqRefNo.Trim().Replace("'", "''") & "'"
                If oSearchRequest.AmtLessThan <> 0 Then strQuery = strQuery & " AND LPD.ReqAmt <= " & oSearchRequest.AmtLessThan
                If oSearchRequest.Segment.Trim() <> "" Then strQuery = strQuery & " AND LT.Segment='" & oSearchRequest.Segment.Trim().Replace("'", "''") & "'"
                If oSearchRequest.BankName.Trim() <> "@" Then strQuery = strQuery & " AND LPD.Comp_Bank_Name = '" & oSearchRequest.BankName.Trim().Replace("'", "''") & "'"
                If oSearchRequest.Status.Trim() <> "@" Then
                    ' RMSSTATUS keeps the request's latest transaction row outside statuses 7, 8
                    ' and 9, and only when that row's status is 5 or 6.
                    If oSearchRequest.Status.Trim() = "RMSSTATUS" Then
                        strQuery = strQuery & " AND LRT.UpdatedOn " _
                                            & " IN (SELECT MAX(UPDATEDON) UPDATEDON FROM LimitRequestTransaction LRI WITH(NOLOCK)" & vbCrLf _
                                            & " WHERE LRI.REQID = LRT.REQID AND STATUS NOT IN (7,8,9)) AND Status IN (5,6) " & vbCrLf
                    ElseIf oSearchRequest.Status.Trim() = "APPROVED" Then
                        ' APPROVED keeps only transaction rows at status 2 with iReRequested 0,
                        ' and a request can still appear once for each such row.
                        strQuery = strQuery & " AND LRT.Status=2 AND iReRequested=0 "
                    ElseIf oSearchRequest.Status.Trim() = "IN PROCESS" Then
                        ' The vbCrLf ends the inactive -- line so the following AND stays in the
                        ' query. IN PROCESS keeps the request's latest transaction row only while
                        ' its status is below 8.
                        strQuery = strQuery & " --AND  FINAL.AMT > 0 " & vbCrLf _
                                            & " AND UpdatedOn in " & vbCrLf _
                                            & " (SELECt MAX(UpdatedOn) FROM LimitRequestTransaction LRI WHERE LRT.REqId=LRI.ReqId) AND Status<8 "
                    Else

                    End If
                    ' The date range applies only when a Status other than "@" is chosen. ToDate
                    ' is rebuilt with time 23:59:59 so that requests made at any time on the last
                    ' day fall inside the BETWEEN.
                    If oSearchRequest.bDate = True Then strQuery = strQuery & " AND LT.ReqDateTime BETWEEN " & ClassLibrary.mdlCommon.D2N(oSearchRequest.FromDate) & " AND " & ClassLibrary.mdlCommon.D2N(CDate(oSearchRequest.ToDate.ToString("dd-MMM-yyyy 23:59:59")))
                End If
            End If

            ' This is appended on both paths, so any request with a status 11 transaction is left
            ' out, whichever filter text came before.
            strQuery = strQuery & " AND LT.REQID NOT IN (SELECT REQID FROM LimitRequestTransaction  WITH(NOLOCK) WHERE Status=11) "
            dtData = objADO.GetDataTable(strQuery, LimitConnectionString)
            ' Nothing from GetDataTable and an empty table both leave bStatus False, but with
            ' different messages.
            If Not IsNothing(dtData) Then
                If dtData.Rows.Count >= 1 Then
                    objFuncResponse.bStatus = True
                    objFuncResponse.Msg = ""
                    objFuncResponse.oRetObject = dtData
                Else
                    objFuncResponse.Msg = "No Limit Details found"
                End If
            Else
                objFuncResponse.Msg = "No Details"
            End If
            Return objFuncResponse

        Catch ex As Exception
            ' Any failure, including a SQL error from the built text, is logged and returned as a
            ' False response instead of being thrown.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            objFuncResponse.bStatus = False
            objFuncResponse.Msg = "Failed to Process Request"
            Return objFuncResponse
        End Try
    End Function

#End Region


End Class

-- Shared views that read tables of 040/050/070 (the ones reading only db/001's tables stand at the end of 001); loaded
-- after db/0NN and before the families' db/2NN, whose views and procedures select from them.
-- Loaded by the SQL Server stand-in (stubs/SqlServer) at start, in file-name order, batch by batch (GO).

IF OBJECT_ID('dbo.LoginClients') IS NOT NULL DROP VIEW dbo.LoginClients
GO
-- The clients each login of the client program sees (all of them for a head-office login, else its branch's; LoginMaster),
-- the clients under each entity (branch, zone, head office) of the entity tree (EntityMaster Lineage), as requests name
-- either, a branch code given as the login (the branch's clients), and every client for the server's own forms, which pass
-- no login (''). vwMainLoginClients, DashLoginClients and dbo.LoginSeesClient read it.
CREATE VIEW dbo.LoginClients AS
SELECT L.LoginID, C.ClientCode FROM dbo.LoginMaster L JOIN dbo.CUSTOMERMASTER C ON L.ISHO = 1 OR C.BranchID = L.BranchID OR C.BranchID = L.LoginID
UNION
SELECT E.EntityId, C.ClientCode FROM dbo.EntityMaster E JOIN dbo.EntityMaster B ON B.Lineage LIKE '%\' + E.EntityId + '\%' JOIN dbo.CUSTOMERMASTER C ON C.BranchID = B.EntityId
UNION
SELECT BranchID, ClientCode FROM dbo.CUSTOMERMASTER WHERE ISNULL(BranchID, '') <> ''
UNION
SELECT '', ClientCode FROM dbo.CUSTOMERMASTER
GO

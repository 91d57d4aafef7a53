-- The store database that AP104 loads and exports: the tables with the columns its SQL names.
CREATE TABLE IF NOT EXISTS ORDERH (OrderPID, OPDate);
CREATE TABLE IF NOT EXISTS TBLAREA (AreaNo, AreaName, Remark);
CREATE TABLE IF NOT EXISTS TBLINFO (AreaNo, TblNo, TblName, TblType, TblSeat, SeqCount, DispTop, DispLeft, DispWidth, DispHeight, Remark);
CREATE TABLE IF NOT EXISTS MENUTYPE (TypeNo, TypeName, Price1Cap, Price2Cap, Price3Cap, Discount, Remark);
CREATE TABLE IF NOT EXISTS MENUITEM (TypeNo, ItemNo, ItemName, ItemCode, ItemType, Price1, Price2, Price3, KPtype, OpenCode, ImgFile, Remark, CtrlFlag, AvailTime);
CREATE TABLE IF NOT EXISTS MENUNOTE (TypeNo, ListNo, ItemNote, Remark);
CREATE TABLE IF NOT EXISTS KPORT (KPort, KPortType, KPortName, PrintList, PrintItem, Remark);
CREATE TABLE IF NOT EXISTS MATLIST (MatNo, MatType, MatName, MatUnit, MatPrice, Remark);
CREATE TABLE IF NOT EXISTS MATUSAGE (MatName, ItemName, UQty1, UQty2, UQty3, Remark, StkNo, UUnit);
CREATE TABLE IF NOT EXISTS RPTTIMESET (ListNo, RptTimeName, TimeB, TimeE, Remark);
CREATE TABLE IF NOT EXISTS xxCODETYPE (CodeType, CodeDscp, SysFlag, CodeLen);
CREATE TABLE IF NOT EXISTS xxCODE (CodeType, Code, Dscp, Remark, ProgCode);
CREATE TABLE IF NOT EXISTS SHIFT (ShiftID, ShiftName, TimeB, TimeE, Remark);
CREATE TABLE IF NOT EXISTS xxPARAM (RNo INTEGER PRIMARY KEY, ParamID, ParamName, ParamValue, Remark);

CREATE TABLE tblCircuits (Circ_strCode TEXT, Circ_strName TEXT, Circ_strAccountCode TEXT);
CREATE TABLE tblProcessDefinition (Process_strId TEXT, Process_strControl TEXT);

CREATE TABLE DocumentType (
  DocumentTypeID INT NOT NULL,
  LangID INT NOT NULL,
  ComputerID INT NOT NULL,
  DocumentTypeHeader VARCHAR(20) NULL,
  PRIMARY KEY (DocumentTypeID, LangID, ComputerID)
);
CREATE TABLE OrderTransaction (
  TransactionID INT NOT NULL,
  ComputerID INT NOT NULL,
  DocType INT NOT NULL,
  ReceiptYear INT NOT NULL,
  ReceiptMonth INT NOT NULL,
  ReceiptID INT NOT NULL,
  PRIMARY KEY (TransactionID, ComputerID)
);

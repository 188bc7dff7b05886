DELETE FROM DocumentType; DELETE FROM Document; DELETE FROM Material; DELETE FROM DocDetail; DELETE FROM Vendor;
DELETE FROM ProductLevel; DELETE FROM StaffRoleInventory; DELETE FROM Staffs; DELETE FROM Company; DELETE FROM ProgramPropertyValue;
INSERT INTO DocumentType VALUES (25, 'Receive from transfer');
INSERT INTO Document (DocumentID, ShopID, DocumentTypeID, DocumentNumber, DocumentRefNumber, InvoiceRef, DocumentDate, DocumentStatus, DocumentNote,
  VendorID, DocumentRefShopID, DocumentToInventoryID, VendorGroupShopID, InsertStaffID, UpdateStaffID, ApproveDocStaffID, InsertDate, UpdateDate, DueDate)
  VALUES (7, 1, 25, 'RT-0007', 'TO-0003', NULL, '2026-12-01 09:30:00', 1, 'Weekly stock', 5, 2, 1, 9, 2, 2, 0, '2026-12-01 09:30:00', '2026-12-02 10:00:00', NULL);
INSERT INTO Material VALUES (1, 'M001', 'Rice 5 kg', 'Bag'), (2, 'M002', 'Fish sauce', 'Bottle');
INSERT INTO DocDetail (DocumentID, ShopID, MaterialID, Amount, PricePerUnit, MaterialDiscount, MaterialVAT)
  VALUES (7, 1, 1, 10, 150.50, 5, 105), (7, 1, 2, 3, 20, 0, 4.20);
INSERT INTO Vendor VALUES (5, 'V05', 'Central Warehouse', '99/1 Sukhumvit Rd', '12 Moo 3', 'Bang Na', 'Bangkok', '10260', '02-111-2222', NULL, 2, 30);
INSERT INTO ProductLevel VALUES (1, 'Main Store'), (2, 'Warehouse A');
INSERT INTO StaffRoleInventory VALUES (2, 1), (2, 2);
INSERT INTO Staffs VALUES (2, 'Somchai', 'Jaidee');
INSERT INTO Company (ShopID, CompanyName, CompanyTaxID) VALUES (1, 'Main Store Co.', '0105'), (9, 'Group Head Office Co.', '0999');
INSERT INTO ProgramPropertyValue VALUES (3, 16, 1, 1);

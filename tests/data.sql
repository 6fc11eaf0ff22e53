-- Test rows: order 1; goods receipts 2 (lines: a bigger unit, VAT included, a material the order lacks), 3 (second receipt), 4 (cancelled)
USE inventory;
DELETE FROM ProgramPropertyValue;
REPLACE INTO shops VALUES (1, 'Main Store'), (2, 'Head Office');
REPLACE INTO staffroleinventory VALUES (1, 1);
REPLACE INTO staffs VALUES (1, 'Somchai', 'Jaidee');
REPLACE INTO companyprofile VALUES (1, 'Main Store Co.', '1 Rama IV', 'Floor 2', 'Bangkok', 'Bangkok', '10110', '02-1', '02-2', '0105'),
  (2, 'Head Office Co.', '5 Sathorn', '', 'Bangkok', 'Bangkok', '10120', '02-3', '02-4', '0107');
REPLACE INTO provinces VALUES (10, 2, 'กรุงเทพมหานคร');
REPLACE INTO vendorgroup VALUES (1, 2);
REPLACE INTO vendors VALUES (1, 1, 'V001', 'Siam Supply', '9 Silom;Bangrak', ' Soi 3', 'Bangkok', 10, '10500', '02-5', '02-6');
REPLACE INTO materials VALUES (1, 'M001', 'Sugar'), (2, 'M002', 'Milk'), (3, 'M003', 'Salt');
REPLACE INTO documenttype VALUES (1, 'Purchase Order'), (2, 'Goods Receipt');
REPLACE INTO document (DocumentID, ShopID, DocumentTypeID, DocumentNumber, DocumentIDRef, DocIDRefShopID, DocumentDate, DocumentStatus,
  DocumentNote, VendorID, TermOfPayment, CreditDay, InventoryID, ToInventoryID, InvoiceRef, InvoicePODate, InvoicePOTotalPriceBeforeVAT,
  InvoicePOTotalPriceIncludeVAT, InsertStaffID, UpdateStaffID, ApproveStaffID, CancelStaffID, InsertDate, UpdateDate, ApproveDate, CancelDate, issmallunit) VALUES
  (1, 1, 1, 'PO-1', 0, 0, '2026-08-01', 2, '', 1, 1, 0, 1, 1, '', NULL, 0, 0, 1, 1, 1, 0, '2026-08-01 09:00', '2026-08-01 09:00', '2026-08-01 10:00', NULL, 1),
  (2, 1, 2, 'GR-2', 1, 1, '2026-08-03', 2, 'First', 1, 1, 0, 1, 1, 'INV-7', '2026-08-03', 358, 20, 1, 1, 1, 0, '2026-08-03 09:00', '2026-08-03 09:30', '2026-08-03 10:00', NULL, 1),
  (3, 1, 2, 'GR-3', 1, 1, '2026-08-05', 1, '', 1, 2, 30, 1, 1, '', NULL, 0, 0, 1, 1, 0, 0, '2026-08-05 09:00', '2026-08-05 09:00', NULL, NULL, 2),
  (4, 1, 2, 'GR-4', 1, 1, '2026-08-06', 3, 'Wrong vendor', 1, 1, 0, 1, 1, '', NULL, 0, 0, 1, 1, 0, 1, '2026-08-06 09:00', '2026-08-06 09:00', NULL, '2026-08-06 11:00', 1);
REPLACE INTO docdetail VALUES (1, 1, 1, 1, 24, 10, 'Piece', 1, 0, 16.8, 1, 240), (1, 1, 2, 2, 10, 10, 'Bottle', 1, 0, 7, 2, 100),
  (2, 1, 1, 1, 2, 120, 'Box', 12, 0, 16.8, 1, 240), (2, 1, 2, 2, 10, 10, 'Bottle', 1, 0, 7, 2, 100), (2, 1, 3, 3, 5, 4, 'Bag', 1, 2, 0, 0, 18);

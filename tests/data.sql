-- The tests' data: receive document 1 (lines of VAT types 0, 1, 2) from transfer document 5, and cancelled document 2 whose type names its own form.
REPLACE INTO company VALUES (1, 'Siam Foods Co., Ltd.', '99 Rama IV Road, Bangkok', '02-123-4567', '0105551234567');
REPLACE INTO inventory VALUES (1, 'Central Kitchen', 1), (2, 'Branch Silom', 1), (3, 'Main Warehouse', 1);
REPLACE INTO staffroleinventory VALUES (2, 1), (2, 2);
REPLACE INTO staffs VALUES (2, 'Somchai', 'Dee'), (3, 'Malee', 'Suk');
REPLACE INTO province VALUES (10, 1, 'Bangkok'), (10, 2, 'กรุงเทพฯ');
REPLACE INTO vendors VALUES (7, 'V007', 'Fresh Farm', 'Fresh Farm Building;Floor 2', '12 Soi 5;Sukhumvit', 'Khlong Toei', 10, '10110', '02-555-0101', '02-555-0102', 2, 30);
REPLACE INTO materials VALUES (1, 'M001', 'Rice', 'kg'), (2, 'M002', 'Fish Sauce', 'bottle'), (3, 'M003', 'Sugar', 'kg');
REPLACE INTO documenttype VALUES (25, 1, 'Receive From Transfer', ''), (25, 2, 'รับโอนสินค้า', ''), (26, 1, 'Receive With Form', 'CRReceiveFromTransferWithCost_Compare-EN.rpt');
REPLACE INTO document VALUES
  (1, 1, 25, 'RT-0001', 'INV-77', '2026-11-02 10:30:00', 'Weekly stock', 1, 7, 1, 2, 5, 3, '2026-11-30', 2, 3, 0, 0, '2026-11-02 10:30:00', '2026-11-03 08:05:09', NULL, NULL),
  (5, 3, 3, 'TR-0005', NULL, '2026-11-01 09:00:00', NULL, 2, 0, 3, 1, 0, 0, NULL, 2, 2, 2, 0, '2026-11-01 09:00:00', '2026-11-01 09:00:00', '2026-11-01 09:10:00', NULL),
  (2, 1, 26, 'RT-0002', NULL, '2026-11-04 10:00:00', 'Wrong shop', 99, 0, 1, 2, 0, 0, NULL, 2, 2, 0, 3, '2026-11-04 10:00:00', '2026-11-04 10:00:00', NULL, '2026-11-05 11:00:00');
REPLACE INTO docdetail VALUES (1, 1, 1, 1, 5, 10, 2, 0, 0), (1, 1, 2, 2, 2, 20, 0, 2.62, 1), (1, 1, 3, 3, 4, 25, 10, 6.30, 2),
  (5, 3, 1, 1, 6, 10, 0, 0, 0), (5, 3, 2, 2, 2, 20, 0, 2.62, 1), (2, 1, 1, 1, 1, 10, 0, 0, 0);

-- Sample data: two hospitals with counters and customers; Star Health (C001) has an automation template
INSERT INTO MULTI_HOSPITAL VALUES ('H01', 'City Hospital', 500), ('H02', 'Lake Hospital', 1000);
INSERT INTO COUNTER VALUES ('CN01', 'Main Counter', 'H01'), ('CN02', 'Insurance Desk', 'H01'), ('CN03', 'Lake Counter', 'H02');
INSERT INTO CUSTOMER VALUES ('C001', 'Star Health', 'H01'), ('C002', 'Care Insurance', 'H01'), ('C003', 'Lake Assurance', 'H02');
INSERT INTO AUTOMATION_TEMPLATE VALUES
  ('C001', 1, 'BILL NO', 'BILLNO'), ('C001', 2, 'BILL DATE', 'BILLDATE'), ('C001', 3, 'PATIENT NO', 'PT_NO'),
  ('C001', 4, 'PATIENT NAME', 'PTC_PTNAME'), ('C001', 5, 'CLAIM NO', 'RCC_CLAIMNO'), ('C001', 6, 'AMOUNT', 'RCN_AMOUNT'),
  ('C001', 7, 'DISCOUNT', 'RDN_DISCOUNT'), ('C001', 8, 'DISALLOWED', 'RCN_DISPUT'), ('C001', 9, 'PENDING', 'RCN_PENDAMT'),
  ('C001', 10, 'TDS', 'RSN_TDS'), ('C001', 11, 'REMARKS', 'RCC_REMARKS');
-- ADMIN may write off beyond the hospital's limit in H02 only
INSERT INTO USER_MENU VALUES ('H01', 'ADMIN', 'IN', 'S', 'BILL_AUTOMATION'), ('H02', 'ADMIN', 'IN', 'S', 'BILL_AUTOMATION'), ('H02', 'ADMIN', 'IN', 'S', 'WRITEOFF_LIMIT');
INSERT INTO SETTINGS VALUES ('MULTIHOSP', 'Y'), ('HOC', 'Y'), ('DECIMAL_FORMAT', '0.00'), ('FINYEAR_START_MONTH', '4');

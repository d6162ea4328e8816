-- Dossier 42: two applicants applying for a personal loan, with the lender stand-in
-- (stubs/Ralvavik on 127.0.0.1:5102) as endpoint. Load after schema.sql.
insert into instell values ('algemeen', 'agent', 'BP77'),
  ('algemeen', 'dc_klantbehoefte_opmerking42', 'Wil de oude lening oversluiten');
insert into fdncombinatie values (1, 42, 'http://127.0.0.1:5102/', 'key-5102');
insert into tabelregels values ('MBRECHT', '2', 'MARRIED');
insert into vxaafi_sbi values ('8510', 'Teacher'), ('8610', 'Nurse');
insert into periodicity values ('1', 'MONTHLY'), ('12', 'YEARLY');

insert into dossier_tab values (42, 42, 'BP77', 4201, 4202);
insert into aanvraag values (42, 'ANNUITY', 'NL91ABNA0417164300', 'CAR', 'Nieuwe auto');
insert into tabvrgrs values (42, 1, '1980-05-01', 1, 1, 1, null), (42, 2, '1982-09-12', 1, 1, 2, null);
insert into algproduct values (42, 'PL60', 12, 120, 18, 75, 80, 2500, 75000, 0, 0);
insert into relatie values
  (4201, 42, 1, 'MALE', 'J.P.', 'Jan', 'van', 'Dijk', '1980-05-01', 'NL', 'jan@example.nl', '0612345678', '2', 2),
  (4202, 42, 2, 'FEMALE', 'M.', 'Maria', null, 'Jansen', '1982-09-12', 'NL', null, null, '2', 2);
insert into adres values (4201, 'Dorpsstraat', '12', 'a', '1234AB', 'Utrecht', '2015-03-01');
insert into werkgever values (1, 4201, 'Scholengroep Utrecht', '8510', null, '2008-08-01', null),
  (2, 4202, 'Ziekenhuis Midden', '8610', null, '2010-01-01', null);
insert into inkomen values (1, 4201, 'FULL_TIME_EMPLOYMENT', 'NET_SALARY', 3150.00, 1, 1),
  (2, 4202, 'PART_TIME_EMPLOYMENT', 'NET_SALARY', 1480.50, 1, 2);
insert into uitgaven values (1, 4201, 'ALIMONY', 250, 1);
insert into lening values (1, 4201, 'MORTGAGE', 1100, 1);
insert into kredieten values (1, 42, 'Oude Bank', 'K-778', 'REVOLVING', 5000, 100, 3200);
insert into bezittingen values (1, 42, 'AUTO');

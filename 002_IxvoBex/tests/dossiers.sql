-- Test dossiers beside samples/dossier.sql (42: a complete one):
-- 43 lacks what the lender needs (no surname, address, income); 44 breaks the product's rules;
-- 45 is sent twice; 46 is sent, then loses what the lender needs; 47 holds a traffic row for InsertNotification.
insert into fdncombinatie values (2, 43, 'http://127.0.0.1:5102/', 'key-5102'),
  (3, 44, 'http://127.0.0.1:5102/', 'key-5102'), (4, 45, 'http://127.0.0.1:5102/', 'key-5102'),
  (5, 46, 'http://127.0.0.1:5102/', 'key-5102');
insert into dossier_tab values (43, 43, 'BP77', 4301, null), (44, 44, 'BP77', 4401, null), (45, 45, 'BP77', 4501, null),
  (46, 46, 'BP77', 4601, null);
insert into aanvraag values (43, 'ANNUITY', null, 'CAR', null), (44, 'ANNUITY', null, 'CAR', null),
  (45, 'ANNUITY', null, 'CAR', null), (46, 'ANNUITY', null, 'CAR', null);
insert into tabvrgrs values (43, 1, '1970-01-01', 1, 1, 1, null), (44, 1, '1950-01-01', 0, 1, 3, '1975-01-01'),
  (45, 1, '1985-01-01', 1, 1, 1, null), (46, 1, '1985-01-01', 1, 1, 1, null);
insert into algproduct values (43, 'PL60', 12, 120, 18, 75, 80, 2500, 75000, 0, 0),
  (44, 'PL60', 12, 120, 18, 75, 80, 2500, 75000, 0, 0), (45, 'PL60', 12, 120, 18, 75, 80, 2500, 75000, 0, 0),
  (46, 'PL60', 12, 120, 18, 75, 80, 2500, 75000, 0, 0);
insert into relatie (relatie_id, polis_id, volgnr, voornaam, geboortedatum) values
  (4301, 43, 1, 'Piet', '1970-01-01'), (4401, 44, 1, 'Kees', '1950-01-01');
insert into relatie (relatie_id, polis_id, volgnr, achternaam, geboortedatum) values (4501, 45, 1, 'Bakker', '1985-01-01'),
  (4601, 46, 1, 'Visser', '1985-01-01');
insert into adres (relatie_id, postcode) values (4501, '3511AA'), (4601, '3512BB');
insert into inkomen values (3, 4501, 'BENEFITS', 'NET_BENEFIT', 1200, 1, null),
  (4, 4601, 'BENEFITS', 'NET_BENEFIT', 1300, 1, null);

insert into instell values ('algemeen', 'dc_klantbehoefte_opmerking45', 'Eerst bellen');
insert into notificatie (notificatie_id, status) values ('100', 'Verwerkt');
insert into fdnverkeer (fdnverkeer_nr, dossierid, loopid, status_kode, aanvraag_nr) values (9001, 47, 1, 2, '700123');

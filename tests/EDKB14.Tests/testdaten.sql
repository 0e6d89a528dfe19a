-- Eigene Daten der Tests: Kunden 5001-5004 (5002, 5003 banklagernd), Dokumenttyp 50 ohne
-- Vorlagendatei, 51 nur mit Office-2010-Vorlage, 52 mit einem zweiseitigen Testbrief (ohne
-- Zeilenumbruch am Ende: auch das letzte Byte der Vorlage zählt).
INSERT INTO partner VALUES (5001, 'Eins', 'Anna'), (5002, 'Zwei', 'Bruno'), (5003, 'Drei', 'Carla'), (5004, 'Vier', 'Dora') ON CONFLICT DO NOTHING;
INSERT INTO vv VALUES (5001, 5001, '500100000001'), (5002, 5002, '500200000002'), (5003, 5003, '500300000003'), (5004, 5004, '500400000004') ON CONFLICT DO NOTHING;
INSERT INTO blkunde VALUES (5002), (5003) ON CONFLICT DO NOTHING;
INSERT INTO office_vorlage (office_vorlagenr, bezeichnung, kopfzeile_generieren) VALUES (50, 'ohne Datei', false), (51, 'nur Office 2010', false), (52, 'Testbrief', true) ON CONFLICT DO NOTHING;
INSERT INTO dokumenttyp VALUES (50, 'ohne Datei', 50), (51, 'Office 2010', 51), (52, 'Testbrief', 52) ON CONFLICT DO NOTHING;
INSERT INTO office_vorlage_datei VALUES (52, 52, convert_to(
    '<?xml version="1.0" encoding="UTF-8"?>' || chr(10) ||
    '<w:wordDocument xmlns:w="http://schemas.microsoft.com/office/word/2003/wordml" xmlns:aml="http://schemas.microsoft.com/aml/2001/core"><w:body>' || chr(10) ||
    '<w:p><aml:annotation w:type="Word.Bookmark.Start" w:name="TGEDKAdresseB"/></w:p>' || chr(10) ||
    '<w:p><w:r><w:t>Testbrief für </w:t></w:r><aml:annotation w:type="Word.Bookmark.Start" w:name="TGEDKVornameNameInhaberB"/></w:p>' || chr(10) ||
    (SELECT string_agg('<w:p><w:r><w:t>Zeile ' || g || '</w:t></w:r></w:p>', chr(10)) FROM generate_series(1, 45) g) || chr(10) ||
    '</w:body></w:wordDocument>', 'UTF8'), 'Testbrief.doc') ON CONFLICT DO NOTHING;
INSERT INTO office2010_vorlage_datei VALUES (51, 51, convert_to(
    '<?xml version="1.0" encoding="UTF-8"?>' || chr(10) ||
    '<w:wordDocument xmlns:w="http://schemas.microsoft.com/office/word/2003/wordml" xmlns:aml="http://schemas.microsoft.com/aml/2001/core"><w:body>' || chr(10) ||
    '<w:p><aml:annotation w:type="Word.Bookmark.Start" w:name="TGEDKAdresseB"/></w:p>' || chr(10) ||
    '<w:p><w:r><w:t>Office-2010-Vorlage für </w:t></w:r><aml:annotation w:type="Word.Bookmark.Start" w:name="TGEDKVornameNameInhaberB"/></w:p>' || chr(10) ||
    '</w:body></w:wordDocument>' || chr(10), 'UTF8'), 4) ON CONFLICT DO NOTHING;
INSERT INTO vorlagenfeld VALUES (5101, 51, 'Name', 'TGEDKVornameNameInhaberB'), (5102, 51, 'Adresse', 'TGEDKAdresseB'),
    (5201, 52, 'Name', 'TGEDKVornameNameInhaberB'), (5202, 52, 'Adresse', 'TGEDKAdresseB') ON CONFLICT DO NOTHING;
INSERT INTO vorlagenfeld_inhalt SELECT f.vorlagenfeldnr, p.nrpar00,
    CASE WHEN f.feldname = 'Name' THEN p.vorname || ' ' || p.name ELSE p.vorname || ' ' || p.name || chr(13) || 'Datenbankweg ' || p.nrpar00 END
    FROM vorlagenfeld f CROSS JOIN partner p WHERE f.vorlagenfeldnr > 5100 AND p.nrpar00 > 5000
    ON CONFLICT DO NOTHING;

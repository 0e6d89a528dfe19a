-- Beispieldaten fuer die Laeufe aus dem README: zwei Kunden (4712 banklagernd), der
-- Dokumenttyp 1 mit seiner Briefvorlage (WordprocessingML) und deren Felder.
INSERT INTO partner VALUES (4711, 'Muster', 'Max'), (4712, 'Beispiel', 'Erika');
INSERT INTO vv VALUES (1, 4711, '123456789012'), (2, 4712, '000123456789');
INSERT INTO blkunde VALUES (4712);
INSERT INTO office_vorlage (office_vorlagenr, bezeichnung, kopfzeile_generieren)
    VALUES (1, 'Begleitbrief Steuerreporting', true);
INSERT INTO dokumenttyp VALUES (1, 'Begleitbrief Steuerreporting', 1);
INSERT INTO office_vorlage_datei VALUES (1, 1, convert_to(
'<?xml version="1.0" encoding="UTF-8"?>
<w:wordDocument xmlns:w="http://schemas.microsoft.com/office/word/2003/wordml" xmlns:aml="http://schemas.microsoft.com/aml/2001/core"><w:body>
<w:p><w:r><w:t>Bank EDOKA</w:t></w:r></w:p>
<w:p><aml:annotation w:type="Word.Bookmark.Start" w:name="TGEDKAdresseB"/></w:p>
<w:p/>
<w:p><w:r><w:t>Deutsches Steuerreporting</w:t></w:r></w:p>
<w:p><w:r><w:t>Sehr geehrte Kundin, sehr geehrter Kunde</w:t></w:r></w:p>
<w:p><w:r><w:t>Beiliegend erhalten Sie den Steuerbericht für </w:t></w:r><aml:annotation w:type="Word.Bookmark.Start" w:name="TGEDKVornameNameInhaberB"/><w:r><w:t>.</w:t></w:r></w:p>
<w:p><w:r><w:t>Freundliche Grüsse</w:t></w:r></w:p>
</w:body></w:wordDocument>
', 'UTF8'), 'Begleitbrief.doc');
INSERT INTO office2010_vorlage_datei SELECT office_vorlage_dateinr, office_vorlagenr, vorlage, 4 FROM office_vorlage_datei;
INSERT INTO vorlagenfeld VALUES (1, 1, 'Name', 'TGEDKVornameNameInhaberB'), (2, 1, 'Adresse', 'TGEDKAdresseB');
INSERT INTO vorlagenfeld_inhalt VALUES
    (1, 4711, 'Max Muster'), (2, 4711, 'Herr Max Muster' || chr(13) || 'Musterweg 1' || chr(13) || '8000 Zürich'),
    (1, 4712, 'Erika Beispiel'), (2, 4712, 'Frau Erika Beispiel' || chr(13) || 'Bahnhofstrasse 2' || chr(13) || '8001 Zürich');

-- Stand-in product tree: start script of a new company database, one batch.
UPDATE Einstellungen SET Wert = 'Standard Firma R4' WHERE Name = 'Firmenname';
INSERT INTO Einstellungen (Name, Wert) VALUES ('Initialisiert', '1');

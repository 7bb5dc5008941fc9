-- frmStatRechercheCopyToto (préparation de commande) : adresse mail des fiches FournMag, à
-- laquelle la commande validée est envoyée au fournisseur (ou au dépôt) et au magasin.
alter table dbo.fournmag add column email varchar(100);

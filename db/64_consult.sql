-- Consultation d'un modèle ou d'un article : stock valorisé et ventes de la période (frmStockStatV, jeux
-- DSStockArt et DSRechStockStatV). frmStatConsult et frmRepartCTL lisent les vues ZoomStat* et ZoomStock de
-- 62_rechstat.sql ; frmStartArticleConsult lit les tables.

-- Désignation d'un article (colonne "Désignation" de frmStockStatV).
alter table dbo.article add column if not exists designation varchar(50);

-- Stock des magasins choisis de l'utilisateur (dbo.filtermag), par article (RechArt) ou par modèle (RechStock),
-- avec la description du modèle (colonnes du filtre produit : idFourn, idCat, idSCat, idMod) : qtt, PA et PV
-- totaux (au prix d'achat moyen et au prix de vente de chaque magasin), PAM et PVM unitaires (moyens, ou, à stock
-- nul, la moyenne des prix des lignes), dernier prix d'achat.
create or replace view dbo.rechart as
select a.idart as id, a.idmod, a.idcoul, a.idtail, a.idlong, a.codeb_ean, coalesce(x.designation, '') as designation,
       a.couleur, a.taille, a.longueur, m.fourn, m.nom as nommod, m.observations as obsmod, m.reference as refmod,
       m.cat, m.scat, m.idcat, m.idscat, m.idfourn, a.dernierpa,
       sum(s.quantite) as qtt, sum(s.quantite * s.prixachatmoy) as pa, sum(s.quantite * s.prixvente) as pv,
       coalesce(sum(s.quantite * s.prixachatmoy) / nullif(sum(s.quantite), 0), avg(s.prixachatmoy)) as pam,
       coalesce(sum(s.quantite * s.prixvente) / nullif(sum(s.quantite), 0), avg(s.prixvente)) as pvm
  from dbo.stockmag s
  join dbo.filtermag f on f.uid = dbo.current_uid() and f.id = s.idmag
  join dbo.rechstatarticle a on a.idart = s.idart
  join dbo.article x on x.id = s.idart
  join dbo.stvtmodele m on m.id = a.idmod
 group by a.idart, a.idmod, a.idcoul, a.idtail, a.idlong, a.codeb_ean, x.designation, a.couleur, a.taille, a.longueur,
          m.fourn, m.nom, m.observations, m.reference, m.cat, m.scat, m.idcat, m.idscat, m.idfourn, a.dernierpa;

create or replace view dbo.rechstock as
select idmod, fourn, nommod, obsmod, refmod, cat, scat, idcat, idscat, idfourn, max(dernierpa) as dernierpa,
       sum(qtt) as qtt, sum(pa) as pa, sum(pv) as pv,
       coalesce(sum(pa) / nullif(sum(qtt), 0), avg(pam)) as pam, coalesce(sum(pv) / nullif(sum(qtt), 0), avg(pvm)) as pvm
  from dbo.rechart
 group by idmod, fourn, nommod, obsmod, refmod, cat, scat, idcat, idscat, idfourn;

-- Ventes de la plage enregistrée dans les magasins choisis (dbo.rechstatvlignes), par article ou par modèle :
-- quantité et montant vendus.
create or replace view dbo.rechstockstatvart as
select l.idart, l.idmod, m.idfourn, m.idcat, m.idscat, sum(l.quantite) as qtt, sum(l.quantite * l.prixvente) as pv
  from dbo.rechstatvlignes l
  join dbo.stvtmodele m on m.id = l.idmod
 group by l.idart, l.idmod, m.idfourn, m.idcat, m.idscat;

create or replace view dbo.rechstockstatv as
select idmod, idfourn, idcat, idscat, sum(qtt) as qtt, sum(pv) as pv
  from dbo.rechstockstatvart
 group by idmod, idfourn, idcat, idscat;

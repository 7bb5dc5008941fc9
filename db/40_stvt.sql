-- slStVt (contrôles des statistiques articles) : listes du filtre produit, fiche d'un modèle,
-- tailles et longueurs d'un modèle, stock par magasin. Les articles se lisent par GetArtGeneralInfo.

-- Fournisseurs (FournMag de type 1).
create view dbo.stvtfourn as
select f.id, f.raison_sociale as nom
  from dbo.fournmag f
 where f.type = 1;

-- Modèles : fournisseur, catégorie, sous-catégorie, critères.
create view dbo.stvtmodele as
select m.id, m.nom, coalesce(m.reference, '') as reference, coalesce(m.observations, '') as observations,
       m.idfourn, coalesce(f.raison_sociale, '') as fourn,
       coalesce(sc.idcat, 0) as idcat, coalesce(c.nom, '') as cat,
       m.idscat, coalesce(sc.nom, '') as scat,
       dbo.getmodcritnoms(m.id) as crit
  from dbo.model m
  left join dbo.fournmag f on f.id = m.idfourn
  left join dbo.souscategorie sc on sc.id = m.idscat
  left join dbo.categorie c on c.id = sc.idcat;

-- Couleurs, tailles et longueurs d'un modèle : celles de ses articles (id 0 : sans).
create view dbo.stvtmodcoul as
select distinct a.idmod, a.idcoul as id, coalesce(x.nom, '') as nom
  from dbo.article a left join dbo.couleur x on x.id = a.idcoul;

create view dbo.stvtmodtaille as
select distinct a.idmod, a.idtail as id, coalesce(x.nom, '') as nom
  from dbo.article a left join dbo.taille x on x.id = a.idtail;

create view dbo.stvtmodlong as
select distinct a.idmod, a.idlong as id, coalesce(x.nom, '') as nom
  from dbo.article a left join dbo.longueur x on x.id = a.idlong;

-- Stock de chaque article dans chaque magasin.
create view dbo.stvtstockmag as
select s.idmag, f.raison_sociale as nommag, a.idmod, s.idart,
       a.idcoul, coalesce(co.nom, '') as couleur, a.idtail, coalesce(t.nom, '') as taille,
       a.idlong, coalesce(l.nom, '') as longueur, coalesce(a.codeb_ean, '') as codeb_ean,
       s.quantite as qtt, s.prixvente as pv
  from dbo.stockmag s
  join dbo.article a on a.id = s.idart
  join dbo.fournmag f on f.id = s.idmag
  left join dbo.couleur co on co.id = a.idcoul
  left join dbo.taille t on t.id = a.idtail
  left join dbo.longueur l on l.id = a.idlong;

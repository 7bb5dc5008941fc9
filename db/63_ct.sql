-- Statistiques articles et commandes (frmStatRechercheCopyToto) : au-delà des vues RechStat* de
-- 62_rechstat.sql, les ventes par article d'un seul magasin choisi avec sa dernière commande et sa
-- dernière livraison (LastComArt, LastLivrArt) et le colisage de l'article (conditionnement : unités
-- par colis, 0 pour l'unité), qui arrondit les quantités à commander.
alter table dbo.article add column if not exists conditionnement numeric(9,2) not null default 0;

create or replace view dbo.rechstatvartunmagtoto as
select v.*, c.lastdatecom, c.lastqttcom, l.lastdatelivr, l.lastqttlivr, coalesce(a.conditionnement, 0) as conditionnement
  from dbo.rechstatvart v
  left join dbo.article a on a.id = v.idart
  left join lateral dbo.lastcomart(v.idart, (select min(m.id) from dbo.filtermag m where m.uid = dbo.current_uid())) c on true
  left join lateral dbo.lastlivrart(v.idart, (select min(m.id) from dbo.filtermag m where m.uid = dbo.current_uid())) l on true;

create or replace view dbo.rechstatvarthorsgcunmagtoto as
select v.*, c.lastdatecom, c.lastqttcom, l.lastdatelivr, l.lastqttlivr, coalesce(a.conditionnement, 0) as conditionnement
  from dbo.rechstatvarthorsgc v
  left join dbo.article a on a.id = v.idart
  left join lateral dbo.lastcomart(v.idart, (select min(m.id) from dbo.filtermag m where m.uid = dbo.current_uid())) c on true
  left join lateral dbo.lastlivrart(v.idart, (select min(m.id) from dbo.filtermag m where m.uid = dbo.current_uid())) l on true;

-- Validation d'une commande préparée (btValidCommande) : les BR du magasin des commandes passées au même
-- fournisseur (ou dépôt) jusqu'à la date des statistiques, sauf la commande idCom qui vient d'être passée. Le
-- reste à livrer de leurs lignes entre au stock du magasin (achat du jour, au prix de la ligne), sort du stock
-- d'un dépôt (BL d'une commande interne) et les lignes sont soldées. Rend le nombre de lignes reçues.
create or replace function dbo.validebrmagasin(idmag integer, idfourn integer, datefin timestamp, idcom integer)
returns integer language sql as $$
    with r as (select l.id, l.idart, a.idmod, l.quantiterest as qtt, l.prixachat, l.prixvente
                 from dbo.commande c join dbo.lignecom l on l.idcom = c.id join dbo.article a on a.id = l.idart
                where c.idmag = $1 and c.idfourn = $2 and c.datecom < $3 + interval '1 day' and c.id <> $4
                  and l.quantiterest > 0),
         solde as (update dbo.lignecom l set quantiterest = 0 from r where l.id = r.id returning r.*),
         achat as (insert into dbo.statachat (idmag, idart, idmod, date, quantite, prixachat, prixvente)
                   select $1, idart, idmod, current_date, qtt, prixachat, prixvente from solde returning 1),
         entree as (insert into dbo.stockmag (idmag, idart, quantite, prixachatmoy, prixvente)
                    select $1, idart, sum(qtt), max(prixachat), max(prixvente) from solde group by idart
                    on conflict (idmag, idart) do update set quantite = stockmag.quantite + excluded.quantite returning 1),
         sortie as (update dbo.stockmag s set quantite = s.quantite - x.qtt
                      from (select idart, sum(qtt) as qtt from solde group by idart) x
                     where s.idmag = $2 and s.idart = x.idart and (select f.type from dbo.fournmag f where f.id = $2) = 2
                    returning 1)
    select count(*)::integer from solde
$$;

-- Les mails de commande partent par le serveur SMTP que l'option 'ServeurSMTP' de dbo.globalOpt nomme (hôte ou
-- hôte:port) ; sans elle, l'écran dit que l'envoi a échoué (la commande reste enregistrée).

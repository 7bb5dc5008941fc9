-- Base "Detail" : objectifs de vente et C.A. des magasins (frmSaisieObj, frmCalculObj,
-- frmCompareObjCA, frmCompareObjCADetail ; les vues StatCA* servent aussi à frmCAEvolution).
-- Le C.A. d'un jour est dbo.statMag.totVente, l'objectif d'un jour dbo.objectif.montant ; NbJour
-- compte les jours non nuls. Les vues lisent la plage de dates de l'utilisateur (userdaterange) ;
-- les vues par magasin (Mag) se limitent à son choix de magasins (filterMag), les autres reçoivent
-- le filtre idMag.

-- C.A. par magasin choisi.
create or replace view dbo.statcamag as
select s.idmag as id, sum(s.totvente)::numeric(19,2) as ca, count(*) filter (where s.totvente <> 0)::int as nbjour
  from dbo.statmag s
  join dbo.userdaterange r on s.date >= r.datedebut and s.date < r.datefin + interval '1 day'
 where s.idmag in (select id from dbo.filtermag where uid = dbo.current_uid())
 group by s.idmag;

-- C.A. par mois (Periode 1 à 12).
create or replace view dbo.statcamois as
select s.idmag, extract(month from s.date)::int as periode, sum(s.totvente)::numeric(19,2) as ca,
       count(*) filter (where s.totvente <> 0)::int as nbjour
  from dbo.statmag s
  join dbo.userdaterange r on s.date >= r.datedebut and s.date < r.datefin + interval '1 day'
 group by s.idmag, extract(month from s.date);

-- C.A. par jour (Periode : jour du mois), avec le commentaire de la caisse du jour.
create or replace view dbo.statcajour as
select s.idmag, extract(day from s.date)::int as periode, s.date, s.totvente as ca,
       coalesce((select string_agg(c.commentaire, ' ') from dbo.caisse c
                  where c.idmag = s.idmag and c.date::date = s.date::date), '')::varchar(250) as commentaire
  from dbo.statmag s
  join dbo.userdaterange r on s.date >= r.datedebut and s.date < r.datefin + interval '1 day';

-- Objectifs par magasin choisi, par mois, par jour.
create or replace view dbo.statobjmag as
select o.idmag as id, sum(o.montant)::numeric(19,2) as ca, count(*) filter (where o.montant <> 0)::int as nbjour
  from dbo.objectif o
  join dbo.userdaterange r on o.date >= r.datedebut and o.date < r.datefin + interval '1 day'
 where o.idmag in (select id from dbo.filtermag where uid = dbo.current_uid())
 group by o.idmag;

create or replace view dbo.statobjmois as
select o.idmag, extract(month from o.date)::int as periode, sum(o.montant)::numeric(19,2) as ca,
       count(*) filter (where o.montant <> 0)::int as nbjour
  from dbo.objectif o
  join dbo.userdaterange r on o.date >= r.datedebut and o.date < r.datefin + interval '1 day'
 group by o.idmag, extract(month from o.date);

create or replace view dbo.statobjjour as
select o.idmag, extract(day from o.date)::int as periode, o.date, o.montant as ca
  from dbo.objectif o
  join dbo.userdaterange r on o.date >= r.datedebut and o.date < r.datefin + interval '1 day';

-- C.A. par magasin et jour de la semaine (jour : lundi 1 ... dimanche 7), nbrJour jours de vente.
create or replace view dbo.statcajoursem as
select s.idmag, extract(isodow from s.date)::int as jour, count(*) filter (where s.totvente <> 0)::int as nbrjour,
       sum(s.totvente)::numeric(19,2) as ca
  from dbo.statmag s
  join dbo.userdaterange r on s.date >= r.datedebut and s.date < r.datefin + interval '1 day'
 group by s.idmag, extract(isodow from s.date);

-- Objectif du magasin pour un jour (créé ou remplacé).
create or replace function dbo.changeobjectif(idmag integer, date timestamp, obj numeric) returns void
language plpgsql as $$
begin
    update dbo.objectif o set montant = obj
     where o.idmag = changeobjectif.idmag and o.date::date = changeobjectif.date::date;
    if not found then
        insert into dbo.objectif (idmag, date, montant) values (changeobjectif.idmag, changeobjectif.date::date, obj);
    end if;
end $$;

-- Objectif du jour date = C.A. du magasin le jour dateRef x coef ; rendu dans montant.
create or replace function dbo.changeobjectifparjour(idmag integer, coef double precision, dateref timestamp,
    date timestamp, inout montant numeric)
language plpgsql as $$
begin
    select round(coalesce(sum(s.totvente), 0) * coef::numeric, 2) into montant
      from dbo.statmag s
     where s.idmag = changeobjectifparjour.idmag and s.date::date = dateref::date;
    perform dbo.changeobjectif(idmag, date, montant);
end $$;

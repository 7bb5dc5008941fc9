-- Base "Detail" : les fonctions que les DataContext mappent (dcStatsDataContext,
-- dcClotureDataContext). Une procédure stockée est une fonction dont les paramètres portent le
-- nom T-SQL sans '@' (OUT ou INOUT pour les paramètres OUTPUT) ; son code retour est le
-- paramètre OUT return_value, ou le résultat entier de la fonction.

-- Stock, prix d'achat moyen et prix de vente d'un article dans un magasin ; -1 sans ligne de stock.
create function dbo.getstockart(idart bigint, idmag integer,
    out qtt numeric, out pa numeric, out pv numeric, out return_value integer)
language plpgsql as $$
begin
    select s.quantite, s.prixachatmoy, s.prixvente into qtt, pa, pv
      from dbo.stockmag s
     where s.idart = getstockart.idart and s.idmag = getstockart.idmag;
    if found then
        return_value := 0;
    else
        qtt := 0; pa := 0; pv := 0;
        return_value := -1;
    end if;
end $$;

-- Description d'un article trouvé par son id, ou par son code EAN si l'id est nul ou <= 0 :
-- fournisseur, modèle, sous-catégorie, catégorie, couleur, taille, longueur. Article inconnu :
-- idArt = -1, chaînes vides, code retour -1.
create function dbo.getartgeneralinfo(inout idart bigint, inout codeean varchar,
    out nomfourn varchar, out nommod varchar, out nomscat varchar, out nomcat varchar,
    out couleur varchar, out taille varchar, out longueur varchar, out return_value integer)
language plpgsql as $$
begin
    select a.id, coalesce(a.codeb_ean, ''), coalesce(f.raison_sociale, ''), m.nom,
           coalesce(sc.nom, ''), coalesce(c.nom, ''), coalesce(co.nom, ''),
           coalesce(t.nom, ''), coalesce(l.nom, '')
      into idart, codeean, nomfourn, nommod, nomscat, nomcat, couleur, taille, longueur
      from dbo.article a
      join dbo.model m on m.id = a.idmod
      left join dbo.fournmag f on f.id = m.idfourn
      left join dbo.souscategorie sc on sc.id = m.idscat
      left join dbo.categorie c on c.id = sc.idcat
      left join dbo.couleur co on co.id = a.idcoul
      left join dbo.taille t on t.id = a.idtail
      left join dbo.longueur l on l.id = a.idlong
     where case when coalesce(getartgeneralinfo.idart, 0) > 0
                then a.id = getartgeneralinfo.idart
                else a.codeb_ean = getartgeneralinfo.codeean end
     limit 1;
    if found then
        return_value := 0;
    else
        idart := -1; codeean := '';
        nomfourn := ''; nommod := ''; nomscat := ''; nomcat := '';
        couleur := ''; taille := ''; longueur := '';
        return_value := -1;
    end if;
end $$;

-- Noms des critères d'un modèle, par ordre alphabétique, séparés par des virgules.
create function dbo.getmodcritnoms(idmod integer) returns varchar
language sql stable as $$
    select coalesce(string_agg(c.nom, ', ' order by c.nom), '')
      from dbo.mod_crit mc
      join dbo.critere c on c.id = mc.idcrit
     where mc.idmod = getmodcritnoms.idmod
$$;

-- Dernière livraison (réception d'achat) d'un article dans un magasin : date et quantité reçue.
create function dbo.lastlivrart(idart bigint, idmag integer)
returns table (lastdatelivr timestamp, lastqttlivr numeric)
language sql stable as $$
    select a.date, sum(a.quantite)
      from dbo.statachat a
     where a.idart = lastlivrart.idart and a.idmag = lastlivrart.idmag and a.quantite > 0
     group by a.date
     order by a.date desc
     limit 1
$$;

-- Dernière commande d'un article pour un magasin : date et quantité commandée.
create function dbo.lastcomart(idart bigint, idmag integer)
returns table (lastdatecom timestamp, lastqttcom numeric)
language sql stable as $$
    select c.datecom, sum(l.quantitecom)
      from dbo.commande c
      join dbo.lignecom l on l.idcom = c.id
     where l.idart = lastcomart.idart and c.idmag = lastcomart.idmag
     group by c.datecom
     order by c.datecom desc
     limit 1
$$;

-- Les dates d'opération écrites ici sont à la seconde : une datetime SQL Server (1/300 s) les
-- relit à l'identique, et LINQ to SQL les compare telles quelles dans ses UPDATE.

-- Clôture fiscale : ajoute les montants d'une clôture au cumul de l'exercice (typePeriode 1
-- courant ou 2 précédent) et au cumul perpétuel (0) du magasin. Un cumul absent est une erreur :
-- la clôture est alors annulée.
create function dbo.updatetotaux(typeperiode integer, idmag integer, totvente numeric,
    montanttva1 numeric, montanttva2 numeric, montanttva3 numeric, montanttva4 numeric,
    montanttva5 numeric)
returns integer
language plpgsql as $$
declare
    n integer;
begin
    update dbo.totalperiode t
       set totalventettc = t.totalventettc + coalesce(updatetotaux.totvente, 0),
           montanttva1 = t.montanttva1 + coalesce(updatetotaux.montanttva1, 0),
           montanttva2 = t.montanttva2 + coalesce(updatetotaux.montanttva2, 0),
           montanttva3 = t.montanttva3 + coalesce(updatetotaux.montanttva3, 0),
           montanttva4 = t.montanttva4 + coalesce(updatetotaux.montanttva4, 0),
           montanttva5 = t.montanttva5 + coalesce(updatetotaux.montanttva5, 0),
           dateoperation = date_trunc('second', localtimestamp)
     where t.idmag = updatetotaux.idmag and t.typeperiode in (0, updatetotaux.typeperiode);
    get diagnostics n = row_count;
    if n < 2 - (updatetotaux.typeperiode = 0)::integer then
        raise exception 'UpdateTotaux : cumuls 0 et % absents pour le magasin %',
            updatetotaux.typeperiode, updatetotaux.idmag;
    end if;
    return 0;
end $$;

-- Changement d'exercice : pour chaque magasin dont l'exercice courant (1) est terminé, ses
-- cumuls deviennent ceux de l'exercice précédent (2) et un exercice courant à zéro commence le
-- lendemain de sa fin, pour un an. Répété tant qu'un exercice courant est terminé.
create function dbo.changeexercicefiscal() returns integer
language plpgsql as $$
begin
    loop
        update dbo.totalperiode p
           set datedebut = c.datedebut, datefin = c.datefin, dateoperation = date_trunc('second', localtimestamp),
               totalventettc = c.totalventettc, montanttva1 = c.montanttva1,
               montanttva2 = c.montanttva2, montanttva3 = c.montanttva3,
               montanttva4 = c.montanttva4, montanttva5 = c.montanttva5
          from dbo.totalperiode c
         where c.typeperiode = 1 and c.datefin < current_date
           and p.typeperiode = 2 and p.idmag = c.idmag;
        insert into dbo.totalperiode (typeperiode, dateoperation, datedebut, datefin, idmag,
               totalventettc, montanttva1, montanttva2, montanttva3, montanttva4, montanttva5)
        select 2, date_trunc('second', localtimestamp), c.datedebut, c.datefin, c.idmag, c.totalventettc,
               c.montanttva1, c.montanttva2, c.montanttva3, c.montanttva4, c.montanttva5
          from dbo.totalperiode c
         where c.typeperiode = 1 and c.datefin < current_date
           and not exists (select 1 from dbo.totalperiode p
                            where p.typeperiode = 2 and p.idmag = c.idmag);
        update dbo.totalperiode
           set datedebut = datefin + interval '1 day',
               datefin = datefin + interval '1 day' + interval '1 year' - interval '1 day',
               dateoperation = date_trunc('second', localtimestamp), totalventettc = 0, montanttva1 = 0,
               montanttva2 = 0, montanttva3 = 0, montanttva4 = 0, montanttva5 = 0
         where typeperiode = 1 and datefin < current_date;
        exit when not found;
    end loop;
    return 0;
end $$;

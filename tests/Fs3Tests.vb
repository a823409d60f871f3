''' <summary>J25, J26: modello di telaio spaziale, soluzione lineare e iterazione non lineare.</summary>
Public Class Fs3Tests

    Private Shared Sub Vicino(atteso As Double, valore As Double, Optional assoluto As Double = 0.000001)
        Assert.True(Math.Abs(valore - atteso) <= assoluto, String.Format("atteso {0}, ottenuto {1}", atteso, valore))
    End Sub

    Private Shared Sub BloccaRotazioni(n As Fs3Nodo)
        n.VincolatoRx = True : n.VincolatoRy = True : n.VincolatoRz = True
    End Sub

    ''' <summary>Legge bilineare simmetrica: pendenza k1 fino a (x1, y1), poi k2 fino a xmax.</summary>
    Private Shared Function Bilineare(x1 As Double, y1 As Double, xmax As Double, ymax As Double) As MatFunLineaSpezzata
        Dim f As New MatFunLineaSpezzata()
        f.PuntoAggiungi(-xmax, -ymax)
        f.PuntoAggiungi(-x1, -y1)
        f.PuntoAggiungi(x1, y1)
        f.PuntoAggiungi(xmax, ymax)
        Return f
    End Function

    ''' <summary>Scrive l'elemento in XML e lo rilegge in una nuova istanza.</summary>
    Private Shared Function RiletturaXml(Of T As {Fs3Elemento, New})(e As T) As T
        Dim sb As New System.Text.StringBuilder
        Using w As XmlWriter = XmlWriter.Create(sb)
            e.ConvertiInXml(w, "urn:midevan:fs3")
        End Using
        Dim letto As New T()
        Using r As XmlReader = XmlReader.Create(New StringReader(sb.ToString()))
            r.MoveToContent()
            letto.ConvertiDaXml(r, "urn:midevan:fs3")
        End Using
        Return letto
    End Function

    <Fact>
    Public Sub J25_TreppiedeConMollaLineare()
        ' Vertice (0, 0, 4) su tre aste lunghe 5 con piedi a raggio 3; EA = 1E5.
        ' Rigidezza verticale del treppiede 3 h^2 EA / L^3 = 38400, molla 9600: con P = 300
        ' l'abbassamento e' 300 / 48000 = 0.00625, la molla porta 60 e ogni asta 240 * 5 / 12 = 100.
        Dim m As New Fs3Modello()
        Dim v As Fs3Nodo = m.AggiungiNodo(0, 0, 4, "vertice")
        Dim piedi As New List(Of Fs3Nodo)
        For i As Integer = 0 To 2
            Dim a As Double = i * 2 * Math.PI / 3
            Dim p As Fs3Nodo = m.AggiungiNodo(3 * Math.Cos(a), 3 * Math.Sin(a), 0)
            p.VincolatoTx = True : p.VincolatoTy = True : p.VincolatoTz = True
            BloccaRotazioni(p)
            m.AggiungiEleAsta(100000, 0, 1, 0, "asta" & i, p, v)
            piedi.Add(p)
        Next
        BloccaRotazioni(v)
        m.AggiungiEleMolla(0, 0, 9600, 0, 0, 0, "molla", v)
        v.AggiungiForze(0, 0, -300, 0, 0, 0)
        m.AggiungiNodo(10, 10, 10) ' nodo non utilizzato

        Dim sol As New Fs3Solutore()
        sol.Calcola(m)

        Vicino(-0.00625, v.SpostamentoZ)
        Vicino(0, v.SpostamentoX) : Vicino(0, v.SpostamentoY)
        Vicino(80, piedi(0).ReazioneFz, 0.00001)
        Vicino(-60, piedi(0).ReazioneFx, 0.00001)
        Vicino(0, piedi(0).ReazioneFy, 0.00001)
        Dim rx, ry, rz As Double
        For Each p As Fs3Nodo In piedi
            rx += p.ReazioneFx : ry += p.ReazioneFy : rz += p.ReazioneFz
        Next
        ' Equilibrio: reazioni + forza della molla (9600 * 0.00625 = 60) = carico.
        Vicino(0, rx, 0.00001) : Vicino(0, ry, 0.00001) : Vicino(300, rz + 60, 0.00001)
        ' Ricalcolo per rigidezze cambiate (qui le stesse): l'abbassamento resta quello.
        sol.Calcola(m, False, True, False, False)
        Vicino(-0.00625, v.SpostamentoZ)

        ' Una molla con la sola rigidezza Z, RX o RY non ha "rigidezze tutte nulle".
        Assert.Equal(0, New Fs3EleMolla(0, 0, 1000, 0, 0, 0, "kz", v).Controlla())
        Assert.Equal(0, New Fs3EleMolla(0, 0, 0, 1000, 0, 0, "krx", v).Controlla())
        Assert.Equal(0, New Fs3EleMolla(0, 0, 0, 0, 1000, 0, "kry", v).Controlla())

        ' Barra di torsione L = 2, G Jp = 100, coppia 10 sull'asse: rotazione 0.2 e reazione -10
        ' lungo X, Y e Z (la coppia Y era passata col segno cambiato).
        For d As Integer = 0 To 2
            Dim mt As New Fs3Modello()
            Dim a As Fs3Nodo = mt.AggiungiNodo(0, 0, 0)
            Dim b As Fs3Nodo = mt.AggiungiNodo(If(d = 0, 2, 0), If(d = 1, 2, 0), If(d = 2, 2, 0))
            a.VincolatoTx = True : a.VincolatoTy = True : a.VincolatoTz = True : BloccaRotazioni(a)
            b.VincolatoTx = True : b.VincolatoTy = True : b.VincolatoTz = True
            b.VincolatoRx = d <> 0 : b.VincolatoRy = d <> 1 : b.VincolatoRz = d <> 2
            mt.AggiungiEleAsta(100000, 100, 1, 1, "barra", a, b)
            b.AggiungiForze(0, 0, 0, If(d = 0, 10, 0), If(d = 1, 10, 0), If(d = 2, 10, 0))
            sol.Calcola(mt)
            Vicino(0.2, {b.RotazioneX, b.RotazioneY, b.RotazioneZ}(d))
            Vicino(-10, {a.ReazioneCx, a.ReazioneCy, a.ReazioneCz}(d), 0.00001)
        Next
        ' Barra lungo (1, 2, 2), G Jp / L = 50, molla rotazionale 50 in punta, coppia 50 sull'asse:
        ' la rotazione e' 0.5 lungo l'asse.
        Dim mo As New Fs3Modello()
        Dim o As Fs3Nodo = mo.AggiungiNodo(0, 0, 0)
        Dim c As Fs3Nodo = mo.AggiungiNodo(1, 2, 2)
        o.VincolatoTx = True : o.VincolatoTy = True : o.VincolatoTz = True : BloccaRotazioni(o)
        c.VincolatoTx = True : c.VincolatoTy = True : c.VincolatoTz = True
        mo.AggiungiEleAsta(100000, 150, 1, 1, "barra", o, c)
        mo.AggiungiEleMolla(0, 0, 0, 50, 50, 50, "molla", c)
        c.AggiungiForze(0, 0, 0, 50 / 3, 100 / 3, 100 / 3)
        sol.Calcola(mo)
        Vicino(0.5 / 3, c.RotazioneX) : Vicino(1 / 3, c.RotazioneY) : Vicino(1 / 3, c.RotazioneZ)
    End Sub

    <Fact>
    Public Sub J26_AstaEMollaNonLineariConvergono()
        ' Asta verticale L = 2, EA = 10000: N = 10000 eps fino a eps = 0.01, poi pendenza 1000.
        ' Molla in z: 5000 w fino a w = 0.01, poi costante 50. Con P = 200: w = 0.12, N = 150.
        Dim m As New Fs3Modello()
        Dim a As Fs3Nodo = m.AggiungiNodo(0, 0, 0)
        Dim b As Fs3Nodo = m.AggiungiNodo(0, 0, 2)
        a.VincolatoTx = True : a.VincolatoTy = True : a.VincolatoTz = True
        BloccaRotazioni(a)
        b.VincolatoTx = True : b.VincolatoTy = True
        BloccaRotazioni(b)
        Dim asta As Fs3EleAstaNonLin = m.AggiungiEleAstaNonLin(Bilineare(0.01, 100, 1, 1090), 10000, 0, 1, 0, "asta", a, b)
        m.AggiungiEleMollaNonLin(Nothing, 0, Nothing, 0, Bilineare(0.01, 50, 10, 50), 5000,
                                 Nothing, 0, Nothing, 0, Nothing, 0, "molla", b)
        b.AggiungiForze(0, 0, 200, 0, 0, 0)
        ' Stessa curva (pendenza 50000) su TX, TZ, RX e RZ con k = 0: la rigidezza viene dalla
        ' curva in tutte le direzioni (prima solo TX, TY e RZ).
        Dim c As Fs3Nodo = m.AggiungiNodo(5, 0, 0)
        c.VincolatoTy = True : c.VincolatoRy = True
        Dim mc As Fs3EleMollaNonLin = m.AggiungiEleMollaNonLin(Bilineare(0.01, 500, 1, 50000), 0, Nothing, 0,
            Bilineare(0.01, 500, 1, 50000), 0, Bilineare(0.01, 500, 1, 50000), 0, Nothing, 0, Bilineare(0.01, 500, 1, 50000), 0, "curve", c)
        c.AggiungiForze(300, 0, 300, 0, 0, 0)
        Vicino(50000, mc.RigidezzaKtZ) : Vicino(50000, mc.RigidezzaKrX)
        Assert.Equal(0, mc.Controlla())

        Dim sol As New Fs3Solutore()
        sol.NonLineareAvvia(m)
        Dim err As Double = 1
        Dim n As Integer = 0
        While err > 0.000000001 AndAlso n < 5000
            err = sol.NonLineareItera(m)
            n += 1
        End While

        Assert.True(err <= 0.000000001, "nessuna convergenza: errore " & err)
        Vicino(0.12, b.SpostamentoZ, 0.00001)
        Vicino(-150, a.ReazioneFz, 0.001)
        Vicino(0.006, c.SpostamentoX, 0.00001) : Vicino(0.006, c.SpostamentoZ, 0.00001)

        ' Rilettura XML in una nuova istanza (prima NullReferenceException: curva e posizione
        ' non venivano create).
        Dim al As Fs3EleAstaNonLin = RiletturaXml(asta)
        Assert.Equal(asta.LeggeEpsNor, al.LeggeEpsNor)
        Dim ml As Fs3EleMollaNonLin = RiletturaXml(mc)
        Assert.Equal(mc.LeggeKrZ, ml.LeggeKrZ)
        Assert.Equal(mc.LeggeKtZ, ml.LeggeKtZ) : Vicino(50000, ml.RigidezzaKrX)
    End Sub

    <Fact>
    Public Sub J26_DueAsteNonLineariNonSiPassanoCarichi()
        ' Due aste identiche e separate, stesso carico: devono dare gli stessi risultati
        ' (P = 150 -> eps = 0.01 + 50 / 1000 = 0.06, u = 0.12).
        Dim m As New Fs3Modello()
        Dim estremi As New List(Of Fs3Nodo)
        Dim appoggi As New List(Of Fs3Nodo)
        For i As Integer = 0 To 1
            Dim a As Fs3Nodo = m.AggiungiNodo(0, i, 0)
            Dim b As Fs3Nodo = m.AggiungiNodo(2, i, 0)
            a.VincolatoTx = True : a.VincolatoTy = True : a.VincolatoTz = True
            BloccaRotazioni(a)
            b.VincolatoTy = True : b.VincolatoTz = True
            BloccaRotazioni(b)
            m.AggiungiEleAstaNonLin(Bilineare(0.01, 100, 1, 1090), 10000, 0, 1, 0, "asta" & i, a, b)
            b.AggiungiForze(150, 0, 0, 0, 0, 0)
            estremi.Add(b) : appoggi.Add(a)
        Next

        Dim sol As New Fs3Solutore()
        sol.NonLineareAvvia(m)
        For n As Integer = 1 To 2000
            If sol.NonLineareItera(m) <= 0.000000001 Then Exit For
        Next

        For i As Integer = 0 To 1
            Vicino(0.12, estremi(i).SpostamentoX, 0.00001)
            Vicino(-150, appoggi(i).ReazioneFx, 0.001)
        Next
    End Sub

End Class

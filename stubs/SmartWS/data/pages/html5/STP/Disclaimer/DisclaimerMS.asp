<html>
<head><title>Disclaimer</title></head>
<body>
<h1>Disclaimer</h1>
<p>Fund data shown to {user_id} (version {version}) is for information only and is no advice to buy or sell.</p>
</body>
</html>
